' Builds WCF clients for three data-service endpoints from the system.serviceModel section of this
' assembly's own .config file, not the host process's. The section group is read once and cached
' in shared fields; each factory reads it on first use and returns Nothing while the file is
' missing. Bindings are rebuilt in code by copying settings from the configured wsHttpBinding
' elements, picked by position. Binding 1 with endpoint 1 serves the 32-bit service, and binding 0
' serves endpoint 0 for the main client and endpoint 2 for the test client. The main and test
' clients also get certificate-validation credentials taken from the first configured endpoint
' behavior.
Imports System.Configuration
Imports System.IO
Imports System.IdentityModel.Selectors
Imports System.ServiceModel
Imports System.ServiceModel.Configuration
Imports System.ServiceModel.Description
Imports System.ServiceModel.Channels

Public Class HyDrawDataServiceClientConfigurator
    ''' <summary>
    ''' Set only after the section group is loaded. While it is False, every factory call tries to
    ''' read the file again.
    ''' </summary>
    Private Shared configurationFileRead As Boolean = False
    ''' <summary>
    ''' Cached system.serviceModel group shared by all factories and binding builders.
    ''' </summary>
    Private Shared serviceModelGroup As ServiceModelSectionGroup
    Private Const MsgCaption As String = "CydeVik.com Data Service"
    ''' <summary>
    ''' Opens the configuration that belongs to the executing assembly's path, then checks that this
    ''' path plus .config exists. If it does not, the user is told, the flag stays False, and the
    ''' next factory call repeats both the check and the message.
    ''' </summary>
    Private Shared Sub ReadConfigurationFile()
        Dim oResManager As New RenneRo.ResManager
        Dim configurationPath As String = ""
        Dim config As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration _
    (System.Reflection.Assembly.GetExecutingAssembly().Location)
        configurationPath = Reflection.Assembly.GetExecutingAssembly().Location & ".config"
        If IO.File.Exists(configurationPath) = False Then
            MsgBox(oResManager.GetString("ConfigurationFileNotFound"), MsgBoxStyle.OkOnly, MsgCaption)
            Return
        End If

        serviceModelGroup = CType(config.GetSectionGroup("system.serviceModel"), ServiceModelSectionGroup)
        configurationFileRead = True
    End Sub
    ''' <summary>
    ''' Reads the configuration on first use and returns Nothing when none is available, which
    ''' callers such as GeometryData then hit as an exception on Open.
    ''' </summary>
    Public Shared Function GetConfiguredClient32BitService() As HyDrawCAD_DataInterface.HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient

        If configurationFileRead = False Then
            ReadConfigurationFile()
        End If

        If configurationFileRead = False Then
            Return Nothing
        End If

        ' Binding index 1 and endpoint index 1 are the second entries in their collections, so
        ' their order in the config file matters: reordering entries gives this client a different
        ' binding or address.
        Dim binding As WSHttpBinding = GetConfiguredBinding1(1)
        Dim address As EndpointAddress = New EndpointAddress( _
        serviceModelGroup.Client.Endpoints(1).Address)
        Return New HyDrawCAD_DataInterface.HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient(binding, address)

    End Function
    ''' <summary>
    ''' Copies one configured wsHttpBinding element, chosen by index, into a code-built
    ''' WSHttpBinding. Index 1 starts from security None with reliable sessions enabled, but
    ''' Security.Mode and ReliableSession.Enabled are both overwritten from configuration below, so
    ''' the file's values win. Unlike GetConfiguredBinding, ReliableSession.Ordered is not copied
    ''' and keeps the constructor default.
    ''' </summary>
    Private Shared Function GetConfiguredBinding1(ByVal BindingIndex As Integer) As WSHttpBinding
        Dim configuredBinding As WSHttpBindingElement
        configuredBinding = serviceModelGroup.Bindings.WSHttpBinding.Bindings(BindingIndex)

        Dim result As New WSHttpBinding
        If BindingIndex = 1 Then
            result = New WSHttpBinding(SecurityMode.None, True)
        Else
            result = New WSHttpBinding()
        End If
        ' Each setting is assigned explicitly, so a binding attribute in the config that is not
        ' listed here has no effect on the client.
        result.CloseTimeout = configuredBinding.CloseTimeout
        result.OpenTimeout = configuredBinding.OpenTimeout
        result.ReceiveTimeout = configuredBinding.ReceiveTimeout
        result.SendTimeout = configuredBinding.SendTimeout
        result.BypassProxyOnLocal = configuredBinding.BypassProxyOnLocal
        result.TransactionFlow = configuredBinding.TransactionFlow
        result.HostNameComparisonMode = configuredBinding.HostNameComparisonMode
        result.MaxBufferPoolSize = configuredBinding.MaxBufferPoolSize
        result.MaxReceivedMessageSize = configuredBinding.MaxReceivedMessageSize
        result.MessageEncoding = configuredBinding.MessageEncoding
        result.TextEncoding = configuredBinding.TextEncoding
        result.UseDefaultWebProxy = configuredBinding.UseDefaultWebProxy
        result.AllowCookies = configuredBinding.AllowCookies

        ' Reader quotas bound the XML reader; for example, a string element longer than
        ' MaxStringContentLength makes the received message fail.
        result.ReaderQuotas.MaxDepth = configuredBinding.ReaderQuotas.MaxDepth
        result.ReaderQuotas.MaxStringContentLength = configuredBinding.ReaderQuotas.MaxStringContentLength
        result.ReaderQuotas.MaxArrayLength = configuredBinding.ReaderQuotas.MaxArrayLength
        result.ReaderQuotas.MaxBytesPerRead = configuredBinding.ReaderQuotas.MaxBytesPerRead
        result.ReaderQuotas.MaxNameTableCharCount = configuredBinding.ReaderQuotas.MaxNameTableCharCount

        result.ReliableSession.InactivityTimeout = configuredBinding.ReliableSession.InactivityTimeout
        result.ReliableSession.Enabled = configuredBinding.ReliableSession.Enabled

        result.Security.Mode = configuredBinding.Security.Mode
        result.Security.Transport.ClientCredentialType = configuredBinding.Security.Transport.ClientCredentialType
        result.Security.Transport.ProxyCredentialType = configuredBinding.Security.Transport.ProxyCredentialType
        result.Security.Transport.Realm = configuredBinding.Security.Transport.Realm


        result.Security.Message.ClientCredentialType = configuredBinding.Security.Message.ClientCredentialType
        result.Security.Message.NegotiateServiceCredential = configuredBinding.Security.Message.NegotiateServiceCredential
        result.Security.Message.AlgorithmSuite = configuredBinding.Security.Message.AlgorithmSuite
        result.Security.Message.EstablishSecurityContext = configuredBinding.Security.Message.EstablishSecurityContext


        Return result
    End Function
    ''' <summary>
    ''' Main-service client on endpoint 0 with binding 0, plus service-certificate validation
    ''' settings read from configuration.
    ''' </summary>
    Public Shared Function GetConfiguredClient() As HyDrawCAD_DataInterface.HyDrawDataService.HyDrawDataServiceClient

        If configurationFileRead = False Then
            ReadConfigurationFile()
        End If

        If configurationFileRead = False Then
            Return Nothing
        End If

        Dim binding As WSHttpBinding = GetConfiguredBinding()
        Dim address As EndpointAddress = New EndpointAddress( _
        serviceModelGroup.Client.Endpoints(0).Address)
        Dim client As HyDrawCAD_DataInterface.HyDrawDataService.HyDrawDataServiceClient = New HyDrawCAD_DataInterface.HyDrawDataService.HyDrawDataServiceClient(binding, address)


        Dim clientCredentials As New ClientCredentials()

        ' configure from the configuration file
        Dim configuredCredentials As X509RecipientCertificateClientElement
        ' Takes the serviceCertificate element of the first behavior in the first
        ' endpoint-behavior entry; the cast expects that element type.
        configuredCredentials = CType(serviceModelGroup.Behaviors.EndpointBehaviors(0)(0).ElementInformation.Properties("serviceCertificate").Value,  _
                                      X509RecipientCertificateClientElement)

        clientCredentials.ServiceCertificate.Authentication.CertificateValidationMode = configuredCredentials.Authentication.CertificateValidationMode
        ' The custom validator is loaded by its type name and created through its parameterless
        ' constructor. If the name does not resolve, Type.GetType returns Nothing and
        ' Activator.CreateInstance throws.
        Dim customValidatorType As Type = Type.[GetType](configuredCredentials.Authentication.CustomCertificateValidatorType)
        clientCredentials.ServiceCertificate.Authentication.CustomCertificateValidator = CType(Activator.CreateInstance(customValidatorType), X509CertificateValidator)

        ' set client credentials on client endpoint
        Dim i As Integer
        ' Removes the ClientCredentials behavior the client already carries, so the configured one
        ' added after the loop replaces it.
        For i = 0 To client.ChannelFactory.Endpoint.Behaviors.Count - 1
            If TypeOf client.ChannelFactory.Endpoint.Behaviors(i) Is ClientCredentials Then
                client.ChannelFactory.Endpoint.Behaviors.RemoveAt(i)
            End If
        Next
        client.ChannelFactory.Endpoint.Behaviors.Add(clientCredentials)

        Return client
    End Function
    ''' <summary>
    ''' Does the same copying as GetConfiguredBinding1, but always from binding 0 and starting from
    ''' a default WSHttpBinding. It also copies ReliableSession.Ordered.
    ''' </summary>
    Private Shared Function GetConfiguredBinding() As WSHttpBinding
        Dim configuredBinding As WSHttpBindingElement
        configuredBinding = serviceModelGroup.Bindings.WSHttpBinding.Bindings(0)

        Dim result As New WSHttpBinding

        result.CloseTimeout = configuredBinding.CloseTimeout
        result.OpenTimeout = configuredBinding.OpenTimeout
        result.ReceiveTimeout = configuredBinding.ReceiveTimeout
        result.SendTimeout = configuredBinding.SendTimeout
        result.BypassProxyOnLocal = configuredBinding.BypassProxyOnLocal
        result.TransactionFlow = configuredBinding.TransactionFlow
        result.HostNameComparisonMode = configuredBinding.HostNameComparisonMode
        result.MaxBufferPoolSize = configuredBinding.MaxBufferPoolSize
        result.MaxReceivedMessageSize = configuredBinding.MaxReceivedMessageSize
        result.MessageEncoding = configuredBinding.MessageEncoding
        result.TextEncoding = configuredBinding.TextEncoding
        result.UseDefaultWebProxy = configuredBinding.UseDefaultWebProxy
        result.AllowCookies = configuredBinding.AllowCookies

        result.ReaderQuotas.MaxDepth = configuredBinding.ReaderQuotas.MaxDepth
        result.ReaderQuotas.MaxStringContentLength = configuredBinding.ReaderQuotas.MaxStringContentLength
        result.ReaderQuotas.MaxArrayLength = configuredBinding.ReaderQuotas.MaxArrayLength
        result.ReaderQuotas.MaxBytesPerRead = configuredBinding.ReaderQuotas.MaxBytesPerRead
        result.ReaderQuotas.MaxNameTableCharCount = configuredBinding.ReaderQuotas.MaxNameTableCharCount

        result.ReliableSession.Ordered = configuredBinding.ReliableSession.Ordered
        result.ReliableSession.InactivityTimeout = configuredBinding.ReliableSession.InactivityTimeout
        result.ReliableSession.Enabled = configuredBinding.ReliableSession.Enabled


        result.Security.Mode = configuredBinding.Security.Mode
        result.Security.Transport.ClientCredentialType = configuredBinding.Security.Transport.ClientCredentialType
        result.Security.Transport.ProxyCredentialType = configuredBinding.Security.Transport.ProxyCredentialType
        result.Security.Transport.Realm = configuredBinding.Security.Transport.Realm


        result.Security.Message.ClientCredentialType = configuredBinding.Security.Message.ClientCredentialType
        result.Security.Message.NegotiateServiceCredential = configuredBinding.Security.Message.NegotiateServiceCredential
        result.Security.Message.AlgorithmSuite = configuredBinding.Security.Message.AlgorithmSuite
        result.Security.Message.EstablishSecurityContext = configuredBinding.Security.Message.EstablishSecurityContext

        Return result
    End Function
    ''' <summary>
    ''' Test-service client on endpoint 2, with the shared binding 0 and the same certificate setup
    ''' as GetConfiguredClient, so both clients depend on the first endpoint behavior in the file.
    ''' </summary>
    Public Shared Function GetConfigureTestClient() As HyDrawCAD_DataInterface.HyDrawDataTestService.HyDrawDataServiceClient

        If configurationFileRead = False Then
            ReadConfigurationFile()
        End If

        If configurationFileRead = False Then
            Return Nothing
        End If

        Dim binding As WSHttpBinding = GetConfiguredBinding()
        Dim address As EndpointAddress = New EndpointAddress( _
        serviceModelGroup.Client.Endpoints(2).Address)
        Dim client As HyDrawCAD_DataInterface.HyDrawDataTestService.HyDrawDataServiceClient = New HyDrawCAD_DataInterface.HyDrawDataTestService.HyDrawDataServiceClient(binding, address)

        Dim clientCredentials As New ClientCredentials()

        ' configure from the configuration file
        Dim configuredCredentials As X509RecipientCertificateClientElement
        configuredCredentials = CType(serviceModelGroup.Behaviors.EndpointBehaviors(0)(0).ElementInformation.Properties("serviceCertificate").Value, X509RecipientCertificateClientElement)

        clientCredentials.ServiceCertificate.Authentication.CertificateValidationMode = configuredCredentials.Authentication.CertificateValidationMode
        Dim customValidatorType As Type = Type.[GetType](configuredCredentials.Authentication.CustomCertificateValidatorType)
        clientCredentials.ServiceCertificate.Authentication.CustomCertificateValidator = CType(Activator.CreateInstance(customValidatorType), X509CertificateValidator)

        ' set client credentials on client endpoint
        Dim i As Integer
        ' Replaces any existing ClientCredentials behavior, as in GetConfiguredClient.
        For i = 0 To client.ChannelFactory.Endpoint.Behaviors.Count - 1
            If TypeOf client.ChannelFactory.Endpoint.Behaviors(i) Is ClientCredentials Then
                client.ChannelFactory.Endpoint.Behaviors.RemoveAt(i)
            End If
        Next
        client.ChannelFactory.Endpoint.Behaviors.Add(clientCredentials)

        Return client
    End Function

End Class
