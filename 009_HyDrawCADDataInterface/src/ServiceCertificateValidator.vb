Imports System.IdentityModel.Selectors
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' The certificate validator that HyDrawCAD DataInterface.dll.config names for the data services'
''' certificate (HyDrawDataServiceClientConfigurator loads it by that name): a certificate is taken
''' while it is within its dates.
''' </summary>
Public Class ServiceCertificateValidator
    Inherits X509CertificateValidator

    Public Overrides Sub Validate(ByVal certificate As X509Certificate2)
        If certificate Is Nothing OrElse Date.Now < certificate.NotBefore OrElse Date.Now > certificate.NotAfter Then
            Throw New System.IdentityModel.Tokens.SecurityTokenValidationException("The data service's certificate is not valid.")
        End If
    End Sub
End Class
