Imports RenneRen.FlexNet
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace FlexNet
#Region "Exceptions"
''' <summary>
''' Derives from Exception rather than CommonLibraryException, so a catch on CommonLibraryException
''' does not catch it.
''' </summary>
Public Class ActivationReturnException
    Inherits Exception

    ''' <summary>
    ''' construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' construct an exception
    ''' </summary>
    ''' <param name="message"></param>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class 'ActivationReturnException

''' <summary>
''' Derives from Exception rather than CommonLibraryException, so a catch on CommonLibraryException
''' does not catch it.
''' </summary>
Public Class ActivationRepairException
    Inherits Exception

    ''' <summary>
    ''' construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' construct an exception
    ''' </summary>
    ''' <param name="message"></param>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class 'ActivationRepairException


''' <summary>
''' Derives from Exception rather than CommonLibraryException, so a catch on CommonLibraryException
''' does not catch it.
''' </summary>
Public Class ProductLicenseSpecificationNotFound
    Inherits Exception

    ''' <summary>
    ''' construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' construct an exception
    ''' </summary>
    ''' <param name="message"></param>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class 'of ProductLicenseSpecificationNotFound


#End Region

#Region "Common Library Base Class"
''' <summary>
''' Common Library
''' Base class for the Activation library
''' 
''' Handles the initialization of the library
''' and the activation handle object.
''' </summary>
Public Class CommonLibrary
    Implements IDisposable
    ''' <summary>
    ''' Native boolean results are 0 for false and 1 for true.
    ''' </summary>
    Friend Const FlexFalse As UInt32 = &H0UI
    Friend Const FlexTrue As UInt32 = &H1UI

#Region "Native Methods"

    ''' <summary>
    ''' All entry points use Cdecl, and string parameters are marshalled as ANSI.
    ''' </summary>
    <DllImport("lmgract.dll", EntryPoint:="flxActCommonLibraryInit", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function flxActCommonLibraryInit(ByVal runtimepath As String) As InitReturnValues
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonHandleOpen", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function flxActCommonHandleOpen(ByRef handle As IntPtr, ByVal mode As ActivationModes, ByRef eerror As ActivationError) As UInt32
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonHandleClose", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function flxActCommonHandleClose(ByVal handle As IntPtr) As UInt32
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonLibraryCleanup", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Sub flxActCommonLibraryCleanup()
    End Sub

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonHandleGetError", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Sub flxActCommonHandleGetError(ByVal handle As IntPtr, ByRef eerror As ActivationError)
    End Sub

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonHandleSetRemoteServer", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function flxActCommonHandleSetRemoteServer(ByVal handle As IntPtr, ByVal targetServer As String) As UInt32
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonHandleGetRemoteServer", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function flxActCommonHandleGetRemoteServer(ByVal handle As IntPtr) As IntPtr
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonHandleSetCommType", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function flxActCommonHandleSetCommType(ByVal handle As IntPtr, ByVal communicationType As CommunicationTypes) As UInt32
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonHandleGetCommType", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function flxActCommonHandleGetCommType(ByVal handle As IntPtr) As CommunicationTypes
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonHandleSetStatusCallback", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function flxActCommonHandleSetStatusCallback(ByVal handle As IntPtr, ByVal callback As StatusCallback, ByVal callerData As IntPtr) As UInt32
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonHandleSetProxyDetails", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function flxActCommonHandleSetProxyDetails(ByVal handle As IntPtr, ByVal port As UInt64, ByVal host As String, ByVal userid As String, ByVal password As String) As UInt32
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonHandleGetLastOpsErrorString", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function flxActCommonHandleGetLastOpsErrorString(ByVal handle As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' The transaction handle is a UInt32 value, not an IntPtr like the activation handle.
    ''' </summary>
    <DllImport("lmgract.dll", EntryPoint:="flxActTransactionCreate", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function flxActTransactionCreate(ByVal handle As IntPtr, ByRef phTransaction As UInt32, ByRef pErr As ActivationError) As UInt32
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActTransactionDestroy", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function flxActTransactionDestroy(ByVal phTransaction As UInt32) As UInt32
    End Function

    <DllImport("lmgract.dll", EntryPoint:="flxActCommonRepairLocalTrustedStorage", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
    Public Shared Function flxActCommonRepairLocalTrustedStorage(ByVal handle As IntPtr) As UInt32
    End Function

#End Region

    ''' <summary>
    ''' Create an Application synchronize instance of the library ,that been used only for activation operations.
    ''' </summary>
    ''' <returns>return CommonLibrary object</returns>
    Friend Shared Function CreateApplicationLibrary() As CommonLibrary
        ' This only opens the handle and does not call InitializeLibrary, so the library must be
        ' initialised before this call.
        Dim commonLib As CommonLibrary = New CommonLibrary()
        commonLib.OpenHandle(ActivationModes.application)
        Return commonLib
    End Function

    ''' <summary>
    ''' Initialize the library
    ''' </summary>
    Public Sub InitializeLibrary()
        ' A null runtime path is passed. alreadyLoaded is accepted, so calling this more than once
        ' does not throw.
        Dim initResult As InitReturnValues = flxActCommonLibraryInit(Nothing)
        If initResult <> InitReturnValues.success And initResult <> InitReturnValues.alreadyLoaded Then
            Throw New InitException(GetDescriptionForEnum(initResult))
        End If
    End Sub

    ''' <summary>
    ''' Open an activation handle
    ''' </summary>
    ''' <param name="activationMode">transaction mode</param>
    Public Sub OpenHandle(ByVal activationMode As ActivationModes)
        Dim eerror As ActivationError = New ActivationError()
        Dim h As IntPtr
        ' h starts as IntPtr.Zero. Handle takes whatever the library writes back, and eerror is
        ' local and dropped after the call.
        flxActCommonHandleOpen(h, activationMode, eerror)
        Handle = h
    End Sub

    ''' <summary>
    ''' Close an activation handle
    ''' </summary>
    Public Sub CloseHandle()
        ' Only the exact value FlexTrue counts as success here, while the setters below fail only
        ' on FlexFalse. A return of 2 would throw here but pass in a setter.
        If flxActCommonHandleClose(Handle) <> FlexTrue Then
            Throw New CloseHandleException("Failed to close activation handle.")
        End If
    End Sub

    ''' <summary>
    ''' Accessor for the underlying handle
    ''' </summary>
    Public Property Handle() As IntPtr
        Get
            Return _handle
        End Get
        Set(ByVal Value As IntPtr)
            _handle = Value
        End Set
    End Property

    ''' <summary>
    ''' IntPtr.Zero means no handle is open, and Dispose skips the close in that case.
    ''' </summary>
    Private _handle As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' Return detailed error information for the 
    ''' last operation performed on this activation handle.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetLastError() As ActivationError
        Dim eerror As ActivationError = New ActivationError()
        flxActCommonHandleGetError(Handle, eerror)
        Return eerror
    End Function

    ''' <summary>
    ''' Get the description from the DescriptionAttribute
    ''' of the major error code of the last error code.
    ''' </summary>
    ''' <returns>Localized error string</returns>
    Public Function GetLastErrorDescription() As String
        ' Only majorError is described, and any minor error detail is not included.
        Return GetDescriptionForEnum(GetLastError().majorError)
    End Function

    ''' <summary>
    ''' Get the description of the last operation error.
    ''' </summary>
    ''' <returns>Localized error string</returns>
    Public Function GetLastOperationsErrorDescription() As String
        Dim err As IntPtr = flxActCommonHandleGetLastOpsErrorString(Handle)
        ' Marshal.PtrToStringAnsi returns Nothing for a zero pointer, so callers must allow a null
        ' string.
        Return Marshal.PtrToStringAnsi(err)
    End Function

    ''' <summary>
    ''' Get the description from the DescriptionAttribute
    ''' of an enum value.
    ''' If the enum doesn't have a DescriptionAttribute, 
    ''' the value.toString() will be returned.
    ''' If the enum value is unkonwn in this version of the API, 
    ''' "Unkown Error" will be returned.
    ''' </summary>
    ''' <param name="value">enum value</param>
    ''' <returns>description</returns>
    Friend Shared Function GetDescriptionForEnum(ByVal value As System.Enum) As String
        ' An undefined numeric value has no named field, so ToString gives its digits and GetField
        ' returns Nothing. Such a code yields "Unknown Error" rather than the raw number.
        Dim fieldInfo As Reflection.FieldInfo = value.GetType().GetField(value.ToString())
        If fieldInfo Is Nothing Then
            Return "Unknown Error"
        End If

        ' Only the first DescriptionAttribute is used, and inherited attributes are not searched.
        Dim attributes() As DescriptionAttribute = CType(fieldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
        If (attributes.Length > 0) Then Return attributes(0).Description
        Return value.ToString()
    End Function

    ''' <summary>
    ''' Statuc callback function.
    ''' </summary>
    ''' <param name="userData">user data that was passed in when the call back was set</param>
    ''' <param name="oldStatus">previous status </param>
    ''' <param name="newStatus">current status</param>
    ''' <returns>Zero</returns>
    <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
    Public Delegate Function StatusCallback(ByVal userData As IntPtr, ByVal oldStatus As UInt32, ByVal newStatus As UInt32) As UInt32

    ''' <summary>
    ''' Set callback to receive information regarding a long running operation.
    ''' </summary>
    ''' <param name="callback">callback object</param>
    ''' <param name="callerData">pointer to optional user data</param>
    Public Sub SetStatusCallback(ByVal callback As StatusCallback, ByVal callerData As IntPtr)
        ' The marshaller does not keep the delegate alive after this call returns. The caller must
        ' hold a reference to it for as long as the library can invoke it, or the garbage
        ' collector may collect it.
        If flxActCommonHandleSetStatusCallback(Handle, callback, callerData) = FlexFalse Then
            Throw New SetCallbackException(GetLastErrorDescription())
        End If
    End Sub

    ''' <summary>
    ''' Set the activation server.
    ''' A server is required for an activation server.
    ''' </summary>
    ''' <param name="serverAddress">url of the activation server</param>
    Public Sub SetActivationServer(ByVal serverAddress As String)
        If flxActCommonHandleSetRemoteServer(Handle, serverAddress) = FlexFalse Then
            Throw New SetServerException(GetLastErrorDescription())
        End If
    End Sub

    ''' <summary>
    ''' Returns the url of the activation server.
    ''' If the server wasn't set, null is returned.
    ''' </summary>
    ''' <returns>activation server</returns>
    Public Function GetActivationServer() As String
        Dim actServerPtr As IntPtr = flxActCommonHandleGetRemoteServer(Handle)
        ' The string is copied into managed memory. A zero pointer gives Nothing, which matches
        ' the unset case.
        Return Marshal.PtrToStringAnsi(actServerPtr)
    End Function


    ''' <summary>
    ''' Set the communication type to be used by this activation handle.
    ''' </summary>
    ''' <param name="communicationType">communication type</param>
    Public Sub SetCommunicationType(ByVal communicationType As CommunicationTypes)
        If flxActCommonHandleSetCommType(Handle, communicationType) = FlexFalse Then
            Throw New SetCommunicationTypeException(GetLastErrorDescription())
        End If
    End Sub

    ''' <summary>
    ''' Get the communication type for this activation handle.
    ''' </summary>
    ''' <returns>CommunicationType</returns>
    Public Function GetCommunicationType() As CommunicationTypes
        Return flxActCommonHandleGetCommType(Handle)
    End Function

    ''' <summary>
    ''' set the proxy for the activation server.
    ''' Call this function to set the proxy at runtime.
    ''' </summary>
    ''' <param name="host">proxy host</param>
    ''' <param name="port">proxy port</param>
    ''' <param name="userName">integrated windows user name</param>
    ''' <param name="password">integrated windows password</param>
    Public Sub SetProxy(ByVal host As String, ByVal port As Integer, ByVal userName As String, ByVal password As String)
        ' Under Visual Basic's default overflow checking, a negative port throws OverflowException
        ' in this conversion before the native call is made.
        If flxActCommonHandleSetProxyDetails(Handle, CType(port, UInt64), host, userName, password) = FlexFalse Then
            Throw New SetProxyException(GetLastErrorDescription())
        End If
    End Sub

    ''' <summary>
    ''' Return an instance of event log using the product name. 
    ''' </summary>
    ''' <param name="message"></param>
    Friend Shared Sub WriteToEventLog(ByVal message As String)
        ' An empty product name falls back to a fixed source name so that the EventLog constructor
        ' always gets a source.
        Dim appName As String = ProductName()
        If String.IsNullOrEmpty(appName) Then appName = "ExampleSoft,Inc."
        ' The log name is empty, so the log is chosen by where the source is registered. Writing
        ' with an unregistered source makes WriteEntry try to register it, which needs rights to
        ' create an event source.
        Dim myLog As System.Diagnostics.EventLog = New System.Diagnostics.EventLog(String.Empty, ".", appName)
        myLog.WriteEntry(message)
    End Sub

    Friend Shared Function ProductName() As String
        ' GetEntryAssembly returns Nothing when the process was started by unmanaged code, as when
        ' a native host loads this plugin. In that case the product name is empty.
        Dim assembly As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
        If assembly Is Nothing Then Return String.Empty
        Dim attributes As Object() = assembly.GetCustomAttributes(GetType(Reflection.AssemblyProductAttribute), False)
        If attributes Is Nothing Or attributes.Length = 0 Then Return String.Empty
        Dim appAttribute As Reflection.AssemblyProductAttribute = CType(attributes(0), Reflection.AssemblyProductAttribute)
        Dim appName As String = appAttribute.Product
        Return appName
    End Function

    Friend Shared Function CompanyName() As String
        ' This uses the executing assembly, the one holding this code, while ProductName uses the
        ' entry assembly. The two can name different assemblies.
        Dim assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        If assembly Is Nothing Then Return String.Empty
        Dim attributes As Object() = assembly.GetCustomAttributes(GetType(Reflection.AssemblyCompanyAttribute), False)
        If attributes Is Nothing Or attributes.Length = 0 Then Return String.Empty
        Dim companyAttribute As Reflection.AssemblyCompanyAttribute = CType(attributes(0), Reflection.AssemblyCompanyAttribute)
        Dim company As String = companyAttribute.Company
        Return company
    End Function


#Region "IDisposable Members"

    ''' <summary>
    ''' Dispose of the library.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' No finalizer is declared, so a handle is closed only through Dispose(True). CloseHandle can
    ''' throw from here.
    ''' </summary>
    Protected Overridable Function Dispose(ByVal disposing As Boolean) As Boolean
        If (disposing) Then
            ' Perform de-initialization with the activation library.
            If Not Handle = IntPtr.Zero Then
                CloseHandle()
            End If
        End If
    End Function

#End Region

End Class
#End Region

#Region "Custom Exceptions for Activation Base Library"

''' <summary>
''' Base exception class for the activation base class.
''' </summary>
Public Class CommonLibraryException
    Inherits Exception

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class 'CommonLibraryException

''' <summary>
''' Initialization failure
''' </summary>
Public Class InitException
    Inherits CommonLibraryException

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class 'of InitException

''' <summary>
''' Open Handle Failure. 
''' </summary>
Public Class OpenHandleException
    Inherits CommonLibraryException

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

End Class 'of OpenHandleException

''' <summary>
''' Close Handle Failure.
''' </summary>
Public Class CloseHandleException
    Inherits CommonLibraryException

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class 'of CloseHandleException

''' <summary>
''' Setting the Remote Server address Failure
''' </summary>
Public Class SetServerException
    Inherits CommonLibraryException

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class 'SetServerException

''' <summary>
''' Setting the Communication Type Failure
''' </summary>
Public Class SetCommunicationTypeException
    Inherits CommonLibraryException

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class 'of SetCommunicationTypeException

''' <summary>
''' Setting the Call Back Failure
''' </summary>
Public Class SetCallbackException
    Inherits CommonLibraryException

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class ' of SetCallbackException

''' <summary>
''' Setting Proxy failed.
''' </summary>
Public Class SetProxyException
    Inherits CommonLibraryException

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Construct an exception
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class 'of SetProxyException

#End Region

End Namespace
