' Removes the activation service through a native installer library and turns its status into
' either an exception or an event-log entry. UnInstall passes the company and product names to the
' native uninstall call, then reads the library's extended status code and maps it onto
' InstallationCodes. That read comes after the uninstall call so that it reports that call's
' outcome. InstallError carries the description of a failed outcome to callers.
Imports System.Runtime.InteropServices

Namespace FlexNet
    Friend Class ActivationServiceInstaller

        ' Success code should be 1 as defined in Windows OS
        Private Const Success As UInt32 = 1
        Private Const Failure As UInt32 = 2

#Region "Version Handling"

        ''' <summary>
        ''' Extended status codes reported by the native library: zero and the 2000-range values
        ''' mean success or no extra detail, and the 1000-range values mean errors.
        ''' </summary>
        Public Enum InstallationCodes

#Region "Success Codes"
            noExtendedInfo = 0
            upgraded = 2001
            noUpgradeRequired = 2002
            installed = 2003
            uninstalled = 2004
            acceptableVersionInstalled = 2006
            licenseUninstalled = 2007

#End Region

#Region "Warning Codes"

#End Region

#Region "Error Codes"
            rebootRequired = 1001
            driverInUse = 1002
            cannotCopyDriver = 1003
            cannotDeleteDriver = 1004
            cannotStart = 1005
            cannotStop = 1006
            accessDenied = 1007
            invalidPath = 1008
            serviceDisabled = 1009
            unrecoverableState = 1010
            unsupportedOS = 1100
#End Region

        End Enum

#End Region
        Friend Shared Sub Install()

        End Sub

        Friend Shared Sub UnInstall()
            ' Only a return of exactly 1 counts as complete; 2 or any other byte is treated as a
            ' failed uninstall.
            Dim uninstallComplete As Boolean = fnpActSvcUninstallWin(CommonLibrary.CompanyName(), CommonLibrary.ProductName()) = Success
            Dim uninstallResult As InstallationCodes = CType(fnpActSvcGetLastErrorWin(), InstallationCodes)

            If (Not uninstallComplete) Then
                Throw New InstallError(CommonLibrary.GetDescriptionForEnum(uninstallResult))
            Else
                ' A successful uninstall that carries extra detail, such as 2007
                ' licenseUninstalled, is only logged and not thrown, while zero produces no log
                ' entry.
                If (uninstallResult <> InstallationCodes.noExtendedInfo) Then
                    CommonLibrary.WriteToEventLog("Activation Service UnInstallation: " + CommonLibrary.GetDescriptionForEnum(uninstallResult))
                End If
            End If
        End Sub

        ''' <summary>
        ''' VBByRefStr passes the strings by reference as ANSI, which lets the native side change
        ''' their contents.
        ''' </summary>
        <DllImport("FNP_Act_Installer", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
        Private Shared Function fnpActSvcInstallWin(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef publisher As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef product As String) As Byte

        End Function

        <DllImport("FNP_Act_Installer", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
        Private Shared Function fnpActSvcUninstallWin(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef publisher As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef product As String) As Byte

        End Function

        <DllImport("FNP_Act_Installer", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
        Private Shared Function fnpActSvcGetLastErrorWin() As UInt32

        End Function

    End Class

    Public Class InstallError
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

End Namespace
