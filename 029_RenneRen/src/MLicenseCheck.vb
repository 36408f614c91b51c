' Shared license-check helpers. When the module is first used, its fields read the lock server
' port, the lock computer name and a localized caption. Its functions show each status change of a
' request, read an embedded text resource, map a product id to a display name and scale a size by
' screen DPI.
Imports System.Text

Imports RenneRo

Imports System.IO
Imports System.Windows.Forms

Public Module MLicenseCheck
    Public oUtility As New HyDrawCAD2021_Utility.CUtility
    Public oLockPortName As String = oUtility.LockServerPort.Trim
    Public oServerName As String = oUtility.LockComputerName.Trim
    Private oResManager As New RenneRo.ResManager

    ''' <summary>
    ''' This depends on oResManager being declared above it, because module fields initialize in
    ''' textual order.
    ''' </summary>
    Public LicenseAdminMsgboxCaption As String = oResManager.GetString("HydrawLicenseManager")

#Region "FlexNet 4.0"

    ''' <summary>
    ''' Callback procedures
    ''' </summary>
    ''' <param name="oldStatus"></param>
    ''' <param name="newStatus"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MStatusCallback(ByVal oldStatus As UInt32, ByVal newStatus As UInt32) As Boolean

        ' The raw UInt32 is cast to Status to look up its text, and the callback returns True for
        ' every status.
        MsgBox(oResManager.GetString("Status") & newStatus & " - " & FlexNet.CommonLibrary.GetDescriptionForEnum(CType(newStatus, FlexNet.Status)))
        Return True
    End Function

#End Region

    Public Enum ActivityModes
        Activation
        Repair
        RReturn
        Renew
        Upgrade
    End Enum

    Public Function GetBufferstringFromFile(ByVal FilePath As String) As String
        Dim oAss As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Try
            'e.g. "MyCompany.MyProject.My_System_File_Folder.filename.txt"
            Dim oStream As Stream = oAss.GetManifestResourceStream(My.Resources.LicenseCheckName & "." & FilePath)
            Dim oReader As StreamReader = New StreamReader(oStream)
            Return oReader.ReadToEnd()
        Catch ex As Exception
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Get product display name.
    ''' </summary>
    ''' <param name="ProductID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetProductDisplayName(ByVal ProductID As String) As String

        ' Trimming and upper-casing let the id match in any letter case and with surrounding
        ' spaces; unmatched ids come back exactly as passed.
        Select Case (ProductID.Trim.ToUpperInvariant())

            Case "HYDRAWCAD"
                Return "HyDraw CAD"

            Case Else
                Return ProductID
        End Select

    End Function

    ''' <summary>
    ''' Log method.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Public Sub Log(ByVal str As String)
    End Sub

    ''' <summary>
    ''' Scales a value by the form's horizontal DPI relative to 96.
    ''' </summary>
    Public Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As Form) As Double
        Try
            If CurrentForm IsNot Nothing Then
                Dim g As Graphics = CurrentForm.CreateGraphics()
                ' At 144 DPI AspectRatio is 1.5, so a Value of 10 becomes 15. If CreateGraphics
                ' throws, the result stays at its default of 0.
                Dim AspectRatio As Double = g.DpiX / 96

                ChangeDimValueAccordingToDPI = Value * AspectRatio
                g.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If

        Catch ex As Exception

        End Try

    End Function

End Module
