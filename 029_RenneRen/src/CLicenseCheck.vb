' Wraps FlexNet licensing calls behind a COM-visible class. It creates or reuses a licensing job,
' checks the product license out and in, reads serial and entitlement data, and borrows and
' returns a license. Most public methods first call SetJobHandle, which lazily runs
' ClassInitialize or adopts the Shared SharedJobHandle, so that a job handle and
' ActivationUtilityInst exist before FlexNet is called. When UseSharedJob is true, the first
' instance to initialize publishes its job in SharedJobHandle, and later instances reuse it until
' ClassUnInitialize clears it. CheckLicense and MDToolsCheckLicense combine checkout with the
' LicenseAuthorization dialog and report failures in message boxes; constructing an instance also
' copies missing drawing templates to disk.
Imports System.Windows.Forms
Imports RenneRo
<ComClass(CLicenseCheck.ClassId, CLicenseCheck.InterfaceId, CLicenseCheck.EventsId)> _
Public Class CLicenseCheck
    Implements System.IDisposable

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "2C0DD07F-4828-4060-9208-9A7CE96B7AA9"
    Public Const InterfaceId As String = "83175C7C-4243-43F0-8EA4-0BD412378244"
    Public Const EventsId As String = "10E593D9-B683-4B66-B212-88A5BFD90D6B"
#End Region

    ''' <summary>
    ''' Filled in the constructor from the resource manager and used as the caption of every message
    ''' box this class shows.
    ''' </summary>
    Private MsgboxCaption As String
    Private CProductVersion As String
    Private NoDays As Integer
    ''' <summary>
    ''' Number of licenses requested by each CheckOut call in this class.
    ''' </summary>
    Private Const LicenseQuantity As Integer = 1
    ''' <summary>
    ''' Shared by all instances. While UseSharedJob is true, the first ClassInitialize (or
    ''' MDToolsClassInitialize) that creates a job stores it here, and later instances copy it
    ''' instead of creating their own job. ClassUnInitialize resets it to zero, and LicenseCheckOut
    ''' does so when the borrowed fulfillment ID changes.
    ''' </summary>
    Public Shared SharedJobHandle As IntPtr = Nothing
#Region "Property"
#Region "Public"
    ''' <summary>
    ''' Builds the server address in port@computer form from oUtility. For example, port "27000" and
    ''' computer "srv1" give "27000@srv1". Unlike ClassInitialize, the parts are not trimmed here.
    ''' </summary>
    Public ReadOnly Property ActiveServer() As String
        Get
            Return oUtility.LockServerPort & "@" & oUtility.LockComputerName
        End Get
    End Property


    ''' <summary>
    ''' SetJobHandle runs first so that ActivationUtilityInst is never Nothing when the trial check
    ''' is made.
    ''' </summary>
    Public ReadOnly Property IsTrialLicense() As Boolean
        Get
            SetJobHandle()
            Return ActivationUtilityInst.IsTrialLicense()
        End Get
    End Property

    ''' <summary>
    ''' Per-instance job handle. CreateJob fills it in ClassInitialize and MDToolsClassInitialize;
    ''' otherwise it is copied from SharedJobHandle. Zero means no job yet, which is what
    ''' SetJobHandle and IsInitialized test.
    ''' </summary>
    Private mvarJobHandle As IntPtr = Nothing
    Public ReadOnly Property JobHandle() As IntPtr
        Get
            Return mvarJobHandle
        End Get
    End Property
    ''' <summary>
    ''' Filled by FlexNet.Feature.InitializeHandle and released by CleanupHandle in
    ''' ClassUnInitialize. It stays zero for an instance that only reused the shared job.
    ''' </summary>
    Private mvarInitHandle As IntPtr = Nothing
    ''' <summary>
    ''' Created by the initialize methods or by SetJobHandle, and disposed in ClassUnInitialize.
    ''' Most license queries in this class go through it.
    ''' </summary>
    Private ActivationUtilityInst As FlexNet.ActivationUtility
#End Region
#End Region

#Region "Methods"

    ' For APIs where we must provide a reference to a resource,
    ' we need to keep the handle returned by FNPInitialize around.

    Private mvarUseSharedJob As Boolean = True
    ''' <summary>
    ''' Defaults to True. Decides whether JobHandle2, IsInitialized and ClassUnInitialize work on
    ''' the Shared SharedJobHandle or on this instance's mvarJobHandle.
    ''' </summary>
    Public Property UseSharedJob() As Boolean
        Get
            Return mvarUseSharedJob
        End Get
        Set(ByVal value As Boolean)
            mvarUseSharedJob = value
        End Set
    End Property
    ' For all calls we must specify a "job".

    ' Here we must provide a handle to the "job".
    Public Function ClassInitialize() As Boolean
        ' Returns True unless an exception escapes the outer Try. A failure part-way can leave a
        ' handle created without the matching attributes set.
        Try
            Dim ClassIsStandAlone As Boolean
            ' A new job is built when no shared job exists yet or when sharing is off; otherwise
            ' the existing shared job is adopted. Or evaluates both sides, which is harmless here
            ' because both are plain field reads.
            If SharedJobHandle = IntPtr.Zero Or Me.mvarUseSharedJob = False Then
                ' The flag is the negation of oUtility.LockIsStandAlone. A True value sends the
                ' job to the license server at port@computer; False leaves the server attribute
                ' empty for a local license.
                ClassIsStandAlone = (Not (oUtility.LockIsStandAlone))
                Try
                    ' A failure here is swallowed so that CreateJob still runs; the outer Try only
                    ' catches failures from the later calls.
                    FlexNet.Feature.InitializeHandle(mvarInitHandle)
                Catch ex As Exception
                    'Always eat the exceptions. .NET has a nit here ... warnings about unhandled exceptions in the debug output. Add try/catch to eliminate.
                End Try
                FlexNet.Feature.CreateJob(mvarJobHandle)
                ActivationUtilityInst = New FlexNet.ActivationUtility
                ' The license type must be applied to the job before the server attribute below,
                ' because both configure the same job and utility pair.
                FlexNet.Feature.SetAttrForLicenseType(mvarJobHandle, ClassIsStandAlone, True, ActivationUtilityInst)
                'Set the license server for the job, or leave it empty for a local license.
                If ClassIsStandAlone = True Then
                    ActivationUtilityInst.CommunicationType = FlexNet.CommunicationTypes.licenseServer
                    ' Both parts are trimmed, so " 27000 " and "srv1 " become "27000@srv1".
                    FlexNet.Feature.SetAttribute(mvarJobHandle, oUtility.LockServerPort.Trim & "@" & oUtility.LockComputerName.Trim)
                Else
                    FlexNet.Feature.SetAttribute(mvarJobHandle, String.Empty)
                End If
                ' Publishing the job lets later instances skip job creation and share this one.
                If (UseSharedJob) Then
                    SharedJobHandle = mvarJobHandle
                End If
            Else
                ' Reuse path: each instance still gets its own ActivationUtility, but the job
                ' handle is the shared one and mvarInitHandle stays zero.
                ActivationUtilityInst = New FlexNet.ActivationUtility
                mvarJobHandle = SharedJobHandle
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    Public Function ClassUnInitialize() As Boolean
        ' Disposes the utility, frees the job, releases the init handle, then zeroes both handle
        ' fields so that SetJobHandle and IsInitialized treat the instance as uninitialized. If
        ' ActivationUtilityInst is Nothing, Dispose throws first, nothing is freed, and False is
        ' returned.
        Try
            ActivationUtilityInst.Dispose()
            FlexNet.Feature.FreeJob(mvarJobHandle)
            FlexNet.Feature.CleanupHandle(mvarInitHandle)
            mvarJobHandle = Nothing
            mvarInitHandle = Nothing
            ' With sharing on, the shared handle is cleared too, so the next initialization by any
            ' instance creates a new job.
            If (UseSharedJob) Then
                SharedJobHandle = Nothing
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Routes reads and writes to SharedJobHandle or mvarJobHandle depending on UseSharedJob.
    ''' ClassInitialize2 and MDToolsLicenseCheckOut use it so that the handle they create lands in
    ''' whichever field is active.
    ''' </summary>
    Public Property JobHandle2() As IntPtr
        Get
            If (Me.mvarUseSharedJob = True) Then
                Return SharedJobHandle
            Else
                Return mvarJobHandle
            End If
        End Get
        Set(ByVal Value As IntPtr)
            If (Me.mvarUseSharedJob = True) Then
                SharedJobHandle = Value
            Else
                mvarJobHandle = Value
            End If
        End Set
    End Property

    ' Here we must provide a handle to the "job".
    Public Function ClassInitialize2() As Boolean
        Try
            Log("ClassInitialize2 = " & ClassInitialize2)
            ' Only the per-instance JobHandle is tested here; when it is nonzero, just a new
            ' ActivationUtility is created and the job is left as it is.
            If (JobHandle = IntPtr.Zero) Then
                Log("ClassInitialize2 JobHandle = IntPtr.Zero")
                Dim ClassIsStandAlone As Boolean
                ClassIsStandAlone = (Not (oUtility.LockIsStandAlone))
                Try
                    ' Properties are read into a local, passed ByRef, and written back, so that
                    ' the value FlexNet writes reaches the field JobHandle2 selects.
                    Dim temp As IntPtr = JobHandle2
                    FlexNet.Feature.InitializeHandle(temp)
                    JobHandle2 = temp
                Catch ex As Exception
                    'Always eat the exceptions. .NET has a nit here ... warnings about unhandled exceptions in the debug output. Add try/catch to eliminate.
                End Try
                ' Same round trip for CreateJob; its handle replaces whatever InitializeHandle
                ' stored through JobHandle2.
                Dim t2 As IntPtr = JobHandle2
                FlexNet.Feature.CreateJob(t2)
                JobHandle2 = t2

                ActivationUtilityInst = New FlexNet.ActivationUtility
                FlexNet.Feature.SetAttrForLicenseType(JobHandle2, ClassIsStandAlone, True, ActivationUtilityInst)
                If ClassIsStandAlone = True Then
                    ActivationUtilityInst.CommunicationType = FlexNet.CommunicationTypes.licenseServer
                    ' Unlike ClassInitialize, the port and computer name are not trimmed here.
                    FlexNet.Feature.SetAttribute(JobHandle2, oUtility.LockServerPort & "@" & oUtility.LockComputerName)
                Else
                    FlexNet.Feature.SetAttribute(JobHandle2, String.Empty)
                End If

            Else
                ActivationUtilityInst = New FlexNet.ActivationUtility
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Checks the field that matches the current sharing mode; zero means not initialized.
    ''' </summary>
    Public Function IsInitialized() As Boolean
        If (UseSharedJob) Then
            Return (SharedJobHandle <> System.IntPtr.Zero)
        Else
            Return (mvarJobHandle <> IntPtr.Zero)
        End If
    End Function

    Private Function LicenseCheckOut(ByRef strMsg As String) As Boolean
        ' Checks out one license of My.Resources.ProductID at the configured version and writes a
        ' localized success or failure text into strMsg. Only a success result returns True;
        ' failures and exceptions fall through to the final Return False.
        SetJobHandle()
        Dim ClassIsStandAlone As Boolean = (Not (oUtility.LockIsStandAlone))
        Try
        If ClassIsStandAlone = True Then
            Dim strFullFillId As String = String.Empty
            Dim strReturnDate As String = String.Empty
            Dim strProduct As String = String.Empty
            ' If the utility was last switched to the operations server, it is switched back and
            ' the job is re-pointed at port@computer before checkout.
            If ActivationUtilityInst.CommunicationType = FlexNet.CommunicationTypes.operationsServer Then
                ActivationUtilityInst.CommunicationType = FlexNet.CommunicationTypes.licenseServer
                FlexNet.Feature.SetAttrForLicenseType(JobHandle, True, True, ActivationUtilityInst)
                FlexNet.Feature.SetAttribute(JobHandle, oUtility.LockServerPort & "@" & oUtility.LockComputerName)
            End If
            Try
                ' When the borrowed fulfillment ID differs from the saved setting, every handle is
                ' zeroed and ClassInitialize builds a fresh job. The new ID is then saved so that
                ' the same ID does not trigger this again. Any exception in this block is ignored
                ' and checkout still proceeds.
                ActivationUtilityInst.GetBorrowedProduct(strFullFillId, strReturnDate, strProduct)
                If Not My.Settings.FullfillmentID = strFullFillId Then
                    mvarJobHandle = Nothing
                    mvarInitHandle = Nothing
                    SharedJobHandle = Nothing
                    ClassInitialize()
                    My.Settings.FullfillmentID = strFullFillId
                    My.Settings.Save()
                End If
            Catch Ex As Exception
            End Try
        Else
            ' Local mode only reapplies the license type with the server flag False; no server
            ' attribute is set.
            FlexNet.Feature.SetAttrForLicenseType(JobHandle, False, True, ActivationUtilityInst)
        End If
            ' For APIs where we must provide a resource handle, we can pass a
            ' pointer-sized piece of storage where the subsequent versions of this
            ' function can use to put resource-specific data.  The memory that backs
            ' this value is undefined by any FNPI API.  In this sample, we don't actually
            ' use the handle for anything, so we'll just ignore it.
            Dim resourceHandle As IntPtr = IntPtr.Zero

            ' If CheckOut() failed, then we performed no action.  That is, we neither obtained a license, nor did we try a different checkout.
            Dim ltest As FlexNet.Feature.ReturnValues = FlexNet.Feature.CheckOut(CObj(mvarJobHandle), My.Resources.ProductID, My.Resources.ProductLicenseVersion, LicenseQuantity, resourceHandle)
            ' CheckOut is given mvarJobHandle boxed with CObj and an unused resource handle, so
            ' only the return code matters.
            If ltest = FlexNet.Feature.ReturnValues.success Then
                strMsg = My.Resources.ProductID & " " & oResManager.GetString("LicenseCheckedOut")
                Return True

            Else
                ' The job's own error text is preferred; the enum description of the return code
                ' is used only when that text is empty.
                Dim errorString As String = FlexNet.Feature.GetErrorString(mvarJobHandle)
                strMsg = My.Resources.ProductID & "  " & oResManager.GetString("LicenseCheckoutFailed")
                If (errorString.Length > 0) Then
                    strMsg = strMsg & System.Environment.NewLine & oResManager.GetString("Errors") & errorString
                Else
                    strMsg = strMsg & System.Environment.NewLine & oResManager.GetString("Errors") & FlexNet.CommonLibrary.GetDescriptionForEnum(ltest)
                End If
            End If
        Catch ex As Exception
            ' Exceptions from any step above end here with the exception message, and the method
            ' returns False.
            strMsg = oResManager.GetString("LicenseCheckoutFailed") & System.Environment.NewLine & ex.Message
        End Try
        Return (False)
    End Function

    ''' <summary>
    ''' Unlike LCheckIn, this calls SetJobHandle first and turns any exception into False.
    ''' </summary>
    Public Function LicenseCheckIn() As Boolean
        Try
            SetJobHandle()
            FlexNet.Feature.CheckIn(mvarJobHandle, My.Resources.ProductID)

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Checks in on mvarJobHandle as it stands, with no SetJobHandle and no exception handling, so
    ''' it relies on an earlier initialization.
    ''' </summary>
    Public Function LCheckIn()
        FlexNet.Feature.CheckIn(mvarJobHandle, My.Resources.ProductID)
    End Function
    'Return a license serial number.  Returns an empty string if none is available.
    Public Function LicenseSerialNumber(Optional ByRef IsTrial As Boolean = False) As String
        ' In server mode the serial number comes from the checkout resource string; in local mode
        ' it comes from the permanent standalone license's vendor data. IsTrial is written only in
        ' the server branch.
        Dim ClassIsStandAlone As Boolean = (Not (oUtility.LockIsStandAlone))

        SetJobHandle()
        Try
            ' For APIs where we must provide a resource handle, we can pass a
            '     pointer-sized piece of storage where the subsequent versions of this
            '     function can use to put resource-specific data.  The memory that backs
            '     this value is undefined by any FNPI API.  In this sample, we don't actually
            '     use the handle for anything, so we'll just ignore it.
            If ClassIsStandAlone = True Then
                Dim resourceHandle As IntPtr = IntPtr.Zero
                ' The returned resource handle is read as an ANSI string of the form type|serial.
                Dim hasLicense As Boolean = (FlexNet.Feature.CheckOut(mvarJobHandle, My.Resources.ProductID, My.Resources.ProductLicenseVersion, LicenseQuantity, resourceHandle) <> FlexNet.Feature.ReturnValues.failed)
                Dim SN As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(resourceHandle)
                If Not SN = "" Then
                    ' The first field selects trial or not and the second is the serial.
                    ' "P|ABC123" gives IsTrial False and "ABC123"; "T|XYZ" gives IsTrial True and
                    ' "XYZ"; a string with no '|' returns an empty string.
                    Dim Strs() As String = SN.Split(New Char() {"|"c})
                    If Strs.Length > 1 Then
                        If Strs(0).Trim.ToUpperInvariant = "P" Then
                            IsTrial = False
                        Else
                            IsTrial = True
                        End If
                        Return Strs(1).Trim
                    Else
                        Return String.Empty
                    End If
                Else
                    Return String.Empty
                End If
            Else
                Dim SerialNumber As String = String.Empty
                ' Returns an empty string when no permanent standalone license exists.
                Dim prodSpec As FlexNet.ProductLicenseSpecification = ActivationUtilityInst.GetPermanentSALicense()
                If Not (prodSpec Is Nothing) Then
                    SerialNumber = prodSpec.GetVendorData()
                End If
                Return SerialNumber
            End If
        Catch ex As Exception
        End Try
        ' Any exception in either branch ends here and returns an empty string.
        Return String.Empty
    End Function
    'Check to see if this is a permanent license or a subscription license that uses a server. In this
    'case we will not present the borrow/return license since it makes no sense.
    Public Function isPermanentNetworkLicense() As Boolean
        ' Checks out and immediately checks in, and uses only the first field of the resource
        ' string. False is returned only when there are two or more fields and the first is not
        ' "P". For example, "T|x" gives False, while "P|x", "x", an empty string or any exception
        ' give True.
        SetJobHandle()
        Try
            Dim resourceHandle As IntPtr = IntPtr.Zero
            Dim hasLicense As Boolean = (FlexNet.Feature.CheckOut(mvarJobHandle, My.Resources.ProductID, _
            My.Resources.ProductLicenseVersion, LicenseQuantity, resourceHandle) <> FlexNet.Feature.ReturnValues.failed)
            FlexNet.Feature.CheckIn(mvarJobHandle, My.Resources.ProductID)
            Dim SN As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(resourceHandle)
            If Not SN = "" Then
                Dim Strs() As String = SN.Split(New Char() {"|"c})
                If Strs.Length > 1 Then
                    If Strs(0).Trim.ToUpperInvariant = "P" Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return True
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            Return True
        End Try
    End Function
    Public Function GetDiskID() As String
        ' Takes the entitlement ID from the first source found: the permanent standalone license,
        ' then GetProductLicenseSpecification(True), then (False); otherwise it returns an empty
        ' string. It does not call SetJobHandle, so ActivationUtilityInst must already exist.
        Dim prodSpec As FlexNet.ProductLicenseSpecification
        prodSpec = ActivationUtilityInst.GetPermanentSALicense()
        If (prodSpec Is Nothing) Then
            prodSpec = ActivationUtilityInst.GetProductLicenseSpecification(True)
        End If

        If Not (prodSpec Is Nothing) Then
            Return (prodSpec.GetEntitlementId())
        Else
            prodSpec = ActivationUtilityInst.GetProductLicenseSpecification(False)
            If Not (prodSpec Is Nothing) Then
                Return (prodSpec.GetEntitlementId())
            Else
                Return String.Empty
            End If
        End If
    End Function
    ' Check out a license for MDTools.
    ' On failure the authorization dialog is shown if activation is required.
    Public Function MDToolsCheckLicense() As Boolean
        ' When oUtility.LockIsStandAlone is True, the authorization dialog runs first; if it is
        ' refused, the error is shown, a checkout is still attempted, and False is returned.
        ' Otherwise a failed checkout opens the dialog. A failed checkout always returns False,
        ' whether or not the dialog was accepted.
        Log("CheckLicense")
        Try
            Dim strMsg As String = String.Empty
            Dim ClassIsStandAlone As Boolean = (Not (oUtility.LockIsStandAlone))
            If ClassIsStandAlone = False Then
                Log("after ActivationUtilityInst.IsPermanentSALicenseExist")
                If Not AuthorizationRequired(strMsg) Then
                    Log("after AuthorizationRequired")
                    If Not strMsg.Trim = String.Empty Then
                        MsgBox(strMsg, MsgBoxStyle.Critical, MsgboxCaption)
                    End If
                    MDToolsLicenseCheckOut(strMsg)
                    Log("after MDToolsLicenseCheckOut")

                    Return False
                End If
            End If
            If Not MDToolsLicenseCheckOut(strMsg) Then
                If Not AuthorizationRequired(strMsg) Then
                    If strMsg.Trim <> String.Empty Then
                        MsgBox(strMsg, MsgBoxStyle.Critical, MsgboxCaption)
                    End If
                    Return False
                Else
                    Return (False)
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Initializes through ClassInitialize2 when needed, then checks out on JobHandle2. The
    ''' messages are fixed English text rather than resource strings, and only success returns True.
    ''' </summary>
    Private Function MDToolsLicenseCheckOut(ByRef strMsg As String) As Boolean
        If (Not (Me.IsInitialized())) Then      ' We need to initialize the JobHandle first. Otherwise, it will be invalid in this senario.
            ClassInitialize2()
        End If
        Try
            Dim res As IntPtr = IntPtr.Zero

            Dim ltest As FlexNet.Feature.ReturnValues = FlexNet.Feature.CheckOut(JobHandle2, My.Resources.ProductID, _
                My.Resources.ProductLicenseVersion, LicenseQuantity, res)
            If ltest = FlexNet.Feature.ReturnValues.success Then
                strMsg = My.Resources.ProductID & "  license checked out ." & My.Resources.ProductID & " " & My.Resources.ProductLicenseVersion
                Return True

            Else
                ' As in LicenseCheckOut, the job's error text wins over the enum description when
                ' it is not empty.
                Dim errorString As String = FlexNet.Feature.GetErrorString(JobHandle2)
                strMsg = My.Resources.ProductID & "  license checkout failed." & My.Resources.ProductID & " " & My.Resources.ProductLicenseVersion
                If (errorString.Length > 0) Then
                    strMsg = strMsg & System.Environment.NewLine & "Error! " & errorString
                Else
                    strMsg = strMsg & System.Environment.NewLine & "Error! " & FlexNet.CommonLibrary.GetDescriptionForEnum(ltest)
                End If
            End If
        Catch ex As Exception
            strMsg = "License checkout Failed." & System.Environment.NewLine & ex.Message
        End Try
        Return (False)
    End Function
    ''' <summary>
    ''' Same sequence as ClassInitialize, except that the license-server mode is forced instead of
    ''' being read from oUtility.
    ''' </summary>
    Public Function MDToolsClassInitialize() As Boolean
        Try
            Dim ClassIsStandAlone As Boolean
            If SharedJobHandle = IntPtr.Zero Or Me.mvarUseSharedJob = False Then
                ' Forced True, so the job always receives the port@computer server attribute and
                ' the empty-attribute branch below is never taken.
                ClassIsStandAlone = True
                Try
                    FlexNet.Feature.InitializeHandle(mvarInitHandle)
                Catch ex As Exception
                    'Always eat the exceptions. .NET has a nit here ... warnings about unhandled exceptions
                    'in the debug output. Add try/catch to eliminate.
                End Try
                FlexNet.Feature.CreateJob(mvarJobHandle)
                ActivationUtilityInst = New FlexNet.ActivationUtility
                FlexNet.Feature.SetAttrForLicenseType(mvarJobHandle, ClassIsStandAlone, True, ActivationUtilityInst)
                'Set the license server for the job, or leave it empty for a local license.
                If ClassIsStandAlone = True Then
                    ActivationUtilityInst.CommunicationType = FlexNet.CommunicationTypes.licenseServer
                    FlexNet.Feature.SetAttribute(mvarJobHandle, _
                        oUtility.LockServerPort.Trim & "@" & oUtility.LockComputerName.Trim)
                Else
                    FlexNet.Feature.SetAttribute(mvarJobHandle, String.Empty)
                End If
                If UseSharedJob Then
                    SharedJobHandle = mvarJobHandle
                End If
            Else
                ActivationUtilityInst = New FlexNet.ActivationUtility
                mvarJobHandle = SharedJobHandle
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    Public Function CheckLicense() As Boolean
        ' When oUtility.LockIsStandAlone is True and no permanent standalone license exists, the
        ' dialog runs; any message is shown, and then the checkout result alone decides the
        ' outcome. Otherwise a failed checkout opens the dialog, and accepting it returns True
        ' without a second checkout.
        Log("CheckLicense")
        Try
            Dim strMsg As String = String.Empty
            Dim ClassIsStandAlone As Boolean = (Not (oUtility.LockIsStandAlone))
            Log("oNetwork in CheckLicense " & ClassIsStandAlone)
            If ClassIsStandAlone = False Then
                ' ActivationUtilityInst must already exist here; if it is Nothing, the exception
                ' is caught below and False is returned.
                If ActivationUtilityInst.IsPermanentSALicenseExist = False Then
                    Log("Before AuthorizationRequired")
                    If Not AuthorizationRequired(strMsg) Then
                        Log("AuthorizationRequired")
                        If Not strMsg.Trim = String.Empty Then
                            MsgBox(strMsg, MsgBoxStyle.Critical, MsgboxCaption)
                        End If
                    End If

                    If Not LicenseCheckOut(strMsg) Then
                        Log("LicenseCheckOut false")
                        Return False
                    End If
                    Log("LicenseCheckOut true")
                    Return True
                End If
            End If
            Log("CheckLicense " & ClassIsStandAlone)
            If Not LicenseCheckOut(strMsg) Then
                Log("CheckLicense Before AuthorizationRequired")
                ' A False from AuthorizationRequired means the dialog was cancelled or threw, and
                ' strMsg then holds the checkout error or the exception text.
                If Not AuthorizationRequired(strMsg) Then
                    Log("CheckLicense Before AuthorizationRequired False " & strMsg)
                    If Not strMsg.Trim = String.Empty Then
                        MsgBox(strMsg, MsgBoxStyle.Critical, MsgboxCaption)
                    End If
                    Return False
                End If
            End If
        Catch Ex As Exception
            Return False
        End Try

        Log("CheckLicense = TRUE")
        Return True
    End Function
    ''' <summary>
    ''' Checkout without any dialog; the caller receives the failure text through strMsg.
    ''' </summary>
    Public Function CheckLicenseOnCommandRun(ByRef strMsg As String) As Boolean
        If LicenseCheckOut(strMsg) = False Then
            Return False
        End If
        Return True
    End Function

#Region "Checkout return"
    Public Function GetAvailableVersionForBorrowing() As String
        ' Starts from the trimmed configured version. If FetchLicenseInfo succeeds and returns
        ' queue data, the data is split into '~' records of version|a|b, and the lowest version
        ' whose second field is greater than its third is chosen. For example,
        ' "2021|5|3~2020|4|4~2019|2|1" gives "2019", because 2020 fails 4>4. Versions compare as
        ' strings, and a non-numeric field makes CInt throw out of this method.
        Dim featureName As String = My.Resources.ProductID
        Dim featureVersion As String = My.Resources.ProductLicenseVersion.Trim
        Dim issued As Int32 = 0
        Dim inUse As Int32 = 0
        Dim queueData As String = String.Empty

        If (FlexNet.Feature.FetchLicenseInfo(JobHandle, featureName, featureVersion, _
            issued, inUse, queueData)) Then
            'when the license was available for checkout
            Dim bOk As Boolean = True
            If (Not queueData Is String.Empty) Then
                Dim borrow() As String = queueData.Split(New Char() {"~"c})
                For i As Integer = 0 To borrow.Length - 1
                    If (Not borrow(i) Is String.Empty) Then
                        Dim str() As String = borrow(i).Split(New Char() {"|"c})
                        If (str.Length >= 3) Then
                            If (CInt(str(1)) > CInt(str(2))) Then
                                ' bOk marks that no qualifying record has been seen yet; the first
                                ' match is taken as is, and later matches replace it only if they
                                ' are smaller.
                                If (bOk = True) Then
                                    featureVersion = str(0)
                                    bOk = False
                                Else
                                    If (featureVersion > str(0)) Then
                                        featureVersion = str(0)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                Return featureVersion
            End If
        End If
        Return featureVersion
    End Function

    Public Function DoBorrow(ByVal BorrowDate As System.DateTime) As Boolean
        ' Dates before today are rejected with the maximum-borrow-period message. If the available
        ' version differs from the configured one, the user must press OK to borrow that version
        ' instead.
        If (BorrowDate >= Now.Date) Then
            Dim AnyMessage As String = String.Empty
            Dim desiredOrExtensionLicenseVersion As String = GetAvailableVersionForBorrowing()
            If desiredOrExtensionLicenseVersion <> My.Resources.ProductLicenseVersion Then
                'The requested version is not available. Ask whether to borrow the available version.
                If MsgBox("HyDraw CAD" & My.Resources.ProductLicenseVersion & " " & oResManager.GetString("LicenseIsNotAvailable") _
                        & vbCrLf & oResManager.GetString("AreYouSureYouWantToBorrowHyDrawCAD") & desiredOrExtensionLicenseVersion & _
                        " " & oResManager.GetString("LicenseMsg"), MsgBoxStyle.OkCancel, MsgboxCaption) = MsgBoxResult.Cancel Then
                    Return False
                End If
            End If
            ' Only the date part is passed, so the time of day in BorrowDate is ignored. On
            ' failure, the utility's message is shown and False is returned.
            If ActivationUtilityInst.BorrowLicense(BorrowDate.Date, desiredOrExtensionLicenseVersion, AnyMessage) Then
                Return True
            Else
                MsgBox(oResManager.GetString("Errors") & System.Environment.NewLine & AnyMessage, MsgBoxStyle.Critical, MsgboxCaption)
            End If
        Else
            ' The day count shown in the message is the literal 30.
            MsgBox(oResManager.GetString("MaximumBorrowPeriod") & 30 & " " & _
                oResManager.GetString("DaysExceeded"), MsgBoxStyle.Information, MsgboxCaption) ' Maximum borrow period is 30 days.
        End If
        Return False
    End Function

    Public Function DoReturn(ByRef BorrowedDate As String, ByRef BorrowedProduct As String) As Boolean
        ' BorrowedProduct is preset to the configured version before GetBorrowedProduct is called
        ' with it and BorrowedDate by reference. A return happens only when a borrowed product is
        ' reported with a non-empty fulfillment ID. A failed return shows the utility's message,
        ' or a generic one when that message is empty.
        Dim strFullFillID As String = String.Empty
        BorrowedProduct = My.Resources.ProductLicenseVersion
        If (ActivationUtilityInst.GetBorrowedProduct(strFullFillID, BorrowedDate, BorrowedProduct)) Then
            If Not strFullFillID = "" Then
                Dim strMessage As String = String.Empty
                If ActivationUtilityInst.ReturnBorrowLicense(strFullFillID, strMessage) Then
                    Return True
                ElseIf Not strMessage = String.Empty Then
                    MsgBox(oResManager.GetString("Error") & " " & strMessage, MsgBoxStyle.Critical, MsgboxCaption)
                Else
                    MsgBox(oResManager.GetString("ErrorOccurredWhileReturningTheLicense"), MsgBoxStyle.Critical, MsgboxCaption)
                End If
            End If

        End If
        Return False
    End Function
#End Region

    ''' <summary>
    ''' Field initializers run before the constructor body, so this is ready when New reads the
    ''' caption.
    ''' </summary>
    Private oResManager As New RenneRo.ResManager

    Public Function AuthorizationRequired(ByRef strMsg As String) As Boolean
        ' Returns True when a valid permanent license already exists or when the activation dialog
        ' is closed with anything other than Cancel. Only the exception path writes strMsg, and it
        ' then returns False.
        Try
            LicenseAuthorization.SetResourceManager(oResManager)
            Dim oForm As LicenseAuthorization = New LicenseAuthorization(MLicenseCheck.ActivityModes.Activation, False)
            Log("Before oForm.HasValidPermanentLicense")
            If oForm.HasValidPermanentLicense Then
                Log("HasValidPermanentLicense=true")
                oForm = Nothing
                Return True
            Else
                If Not (oForm.ShowDialog() = DialogResult.Cancel) Then
                    oForm = Nothing
                    Return True
                Else
                    oForm = Nothing
                    Return False
                End If
            End If

        Catch ex As Exception
            strMsg = ex.Message
            Return False
        End Try
    End Function
    Public Sub ResetTrialASR()
        ' A fresh utility replaces the instance field, resets the trial, and is disposed straight
        ' away.
        ActivationUtilityInst = New FlexNet.ActivationUtility
        ActivationUtilityInst.ResetTrialASR()
        ActivationUtilityInst.Dispose()
    End Sub

#End Region

#Region " IDisposable Support "
    Private disposedValue As Boolean = False ' To detect redundant calls

    ''' <summary>
    ''' Only records that Dispose ran; the job and init handles are released by ClassUnInitialize,
    ''' not here.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub
    'If the JobHandle is not set, take the shared job handle or initialize a new job.
    'This subroutine is called by other subroutines and cannot call itself to check.
    Private Sub SetJobHandle()
        ' Lazy setup: adopt the shared job if one exists, otherwise run ClassInitialize.
        ' ClassInitialize may fail silently, leaving the handle zero.
        If (Me.mvarJobHandle = IntPtr.Zero) Then
            If SharedJobHandle = IntPtr.Zero Then
                ClassInitialize()
            Else
                mvarJobHandle = SharedJobHandle
            End If
        End If
        ' Covers an instance whose job was copied from the shared handle without going through an
        ' initialize method.
        If (ActivationUtilityInst Is Nothing) Then
            ActivationUtilityInst = New FlexNet.ActivationUtility
        End If

    End Sub
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Suppressing finalization is harmless here because the class declares no finalizer.
        GC.SuppressFinalize(Me)
    End Sub
    Public Sub New()
        MyBase.New()
        ' Every construction sets the caption and then writes any missing template files to disk.
        MsgboxCaption = oResManager.GetString("RenneRen")
        CopyTemplateFile()
    End Sub

#End Region
    Private Sub CopyTemplateFile()
        Try
            ' Picks an Italian or default template folder from the current culture, creates it if
            ' needed, and writes each template from its embedded resource only when the file is
            ' absent, so existing files are never overwritten. Any I/O failure is swallowed, which
            ' leaves the remaining files unwritten.
            Dim sTemplateFilePath As String = String.Empty
            If oResManager.GetCurrentCulture.ToString = "it-IT" Then
                sTemplateFilePath = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\ExampleVendor\HyDraw CAD 2021\R2021\ita\Template"
            Else
                sTemplateFilePath = Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\ExampleVendor\HyDraw CAD 2021\R2021\enu\Template"
            End If
            If Not IO.Directory.Exists(sTemplateFilePath) Then IO.Directory.CreateDirectory(sTemplateFilePath)
            If oResManager.GetCurrentCulture.ToString = "it-IT" Then
                ' In the Italian set, three of these files come from the same metric resource and
                ' only the imperial file differs.
                If Not IO.File.Exists(sTemplateFilePath & "\Hydraw.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\Hydraw.dwt", My.Resources.HyDraw_Metric_IT)
                If Not IO.File.Exists(sTemplateFilePath & "\Hydrawiso.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\Hydrawiso.dwt", My.Resources.HyDraw_Metric_IT)
                If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Metric.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Metric.dwt", My.Resources.HyDraw_Metric_IT)
                If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Imperial.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Imperial.dwt", My.Resources.HyDraw_Imperial_IT)
            Else
                If Not IO.File.Exists(sTemplateFilePath & "\Hydraw.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\Hydraw.dwt", My.Resources.HyDraw)
                If Not IO.File.Exists(sTemplateFilePath & "\Hydrawiso.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\Hydrawiso.dwt", My.Resources.HyDrawiso)
                If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Imperial.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Imperial.dwt", My.Resources.HyDraw_Imperial)
                If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Metric.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Metric.dwt", My.Resources.HyDraw_Metric)
            End If

            ' The title-block templates are the same for both cultures and are written after the
            ' culture-specific files.
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block A Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block A Size.dwt", My.Resources.HyDraw_Title_Block_A_Size)
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block B Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block B Size.dwt", My.Resources.HyDraw_Title_Block_B_Size)
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block C Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block C Size.dwt", My.Resources.HyDraw_Title_Block_C_Size)
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block D Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block D Size.dwt", My.Resources.HyDraw_Title_Block_D_Size)
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block E Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block E Size.dwt", My.Resources.HyDraw_Title_Block_E_Size)
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block F Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block F Size.dwt", My.Resources.HyDraw_Title_Block_F_Size)
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block A0 Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block A0 Size.dwt", My.Resources.HyDraw_Title_Block_A0_Size)
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block A1 Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block A1 Size.dwt", My.Resources.HyDraw_Title_Block_A1_Size)
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block A2 Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block A2 Size.dwt", My.Resources.HyDraw_Title_Block_A2_Size)
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block A3 Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block A3 Size.dwt", My.Resources.HyDraw_Title_Block_A3_Size)
            If Not IO.File.Exists(sTemplateFilePath & "\HyDraw Title Block A4 Size.dwt") Then IO.File.WriteAllBytes(sTemplateFilePath & "\HyDraw Title Block A4 Size.dwt", My.Resources.HyDraw_Title_Block_A4_Size)
        Catch ex As Exception

        End Try
    End Sub
End Class
