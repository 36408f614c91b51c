Imports System.Runtime.InteropServices

Namespace FlexNet

    ''' <summary>
    ''' Local trial activation: repairs trusted storage and adds or resets the trial from an ASR
    ''' text. It works on the activation handle of the CommonLibrary passed in.
    ''' </summary>
    Public Class TrialLicensing
        Inherits RenneRen.FlextNet.FlexObject

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcAddASRFromBuffer", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonLicSpcAddASRFromBuffer(licenseSpecHandle As IntPtr, buffer As String) As UInteger
        End Function

        <DllImport("lmgract.dll", EntryPoint:="flxActCommonLicSpcResetASRFromBuffer", CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.Cdecl)>
        Private Shared Function flxActCommonLicSpcResetASRFromBuffer(licenseSpecHandle As IntPtr, buffer As String) As UInteger
        End Function

        Public Sub New(ByVal appLibrary As CommonLibrary)
            MyBase.New(appLibrary, Nothing)
            ' Without the activation library no trial can be activated.
            If appLibrary Is Nothing Then
                Throw New ActivateTrialLicException(CommonLibrary.GetDescriptionForEnum(ActivationErrors.initFailed))
            End If
            Me.Handle = appLibrary.Handle
        End Sub

        Public Function RepairLocalTrustedStorage(ByVal activationHandle As IntPtr) As Boolean
            Return CommonLibrary.flxActCommonRepairLocalTrustedStorage(activationHandle) <> CommonLibrary.FlexFalse
        End Function

        ''' <summary>
        ''' A refused trial (used up, expired or already activated) raises ActivateTrialLicException.
        ''' </summary>
        Public Sub AddASRFromBuffer(ByVal licenseSpecHandle As IntPtr, ByVal buffer As String)
            If flxActCommonLicSpcAddASRFromBuffer(licenseSpecHandle, buffer) = CommonLibrary.FlexFalse Then
                Throw New ActivateTrialLicException(AppLibrary.GetLastErrorDescription())
            End If
        End Sub

        Public Sub ResetASRFromBuffer(ByVal licenseSpecHandle As IntPtr, ByVal buffer As String)
            If flxActCommonLicSpcResetASRFromBuffer(licenseSpecHandle, buffer) = CommonLibrary.FlexFalse Then
                Throw New ActivateTrialLicException(AppLibrary.GetLastErrorDescription())
            End If
        End Sub

    End Class

End Namespace

Namespace FlexNet

    ''' <summary>
    ''' The trial could not be added or reset: it is used up, expired or already activated.
    ''' </summary>
    Public Class ActivateTrialLicException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

End Namespace
