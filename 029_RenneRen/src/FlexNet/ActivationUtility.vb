' Wraps a native licensing library to read license records from trusted storage, decide
' activation, trial and borrow state, build activation, repair and return requests, and apply
' responses. Almost every query follows the same path: GetLicenseSpecifications (local) or
' GetLicenseSpecificationsForServer loads a LicenseSpecification, the code walks its products, and
' keeps only those whose product ID matches My.Resources.ProductID and whose version matches
' My.Resources.ProductLicenseVersion, or sometimes exceeds it. The constructor must succeed in
' creating appLibrary before any of this works, because every specification, trial, borrow and
' transaction object is built from it. SetCommDetails pins this instance with a GCHandle so native
' status callbacks can reach it, and Dispose releases that handle and the library.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Globalization
Imports System.Threading
Imports RenneRen.FlextNet


Namespace FlexNet
''' <summary>
''' Holds the license-library session (appLibrary) plus connection, proxy and vendor-data settings.
''' It answers license questions by scanning trusted-storage records, which are filtered by
''' fulfillment type (trial, publisherActivation, servedActivation) and by trust flags.
''' </summary>
Public Class ActivationUtility
    Implements IDisposable

#Region "Activation ID"
    ''' <summary>
    ''' Fallback entitlement ID. ActivationId returns it only when neither the setter nor the
    ''' ENTITLEMENT_ID environment variable supplies a non-empty value.
    ''' </summary>
    Private Const DefaultEntitlementId As String = "ENTL_ZalviNex_2020_STA"


    ''' <summary>
    ''' Creates the shared instance on the first read and returns that same object on every later
    ''' read. Nothing here stops callers from also constructing their own instances with New.
    ''' </summary>
    Public ReadOnly Property Instance() As ActivationUtility
        Get
            If _instance Is Nothing Then
                _instance = New ActivationUtility()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Backing store for Instance. It is Shared, so the one lazily created object is common to the
    ''' whole process.
    ''' </summary>
    Private Shared _instance As ActivationUtility


    ''' <summary>
    ''' Resolves the ID by precedence: a non-empty value set through this property wins, then a
    ''' non-empty ENTITLEMENT_ID environment variable, then the trimmed default constant. Setting an
    ''' empty string or Nothing therefore falls through to the next source rather than clearing the
    ''' ID.
    ''' </summary>
    Public Property ActivationId() As String
        Get
            Dim activationIdAppSetting As String = _activationId
            If Not String.IsNullOrEmpty(activationIdAppSetting) Then
                Return activationIdAppSetting
            End If

            ' Failing that, we look to the environment variable
            Dim activationIdEnvironmentVariable As String = Environment.GetEnvironmentVariable("ENTITLEMENT_ID")
            If Not String.IsNullOrEmpty(activationIdEnvironmentVariable) Then
                Return activationIdEnvironmentVariable
            End If

            ' Last resort: Sample entitlement ID
            Return DefaultEntitlementId.Trim()
        End Get
        Set(ByVal value As String)
            _activationId = value
        End Set
    End Property
    ''' <summary>
    ''' Raw value from the setter. It is kept separate so the getter can still fall back when this
    ''' is empty.
    ''' </summary>
    Private _activationId As String

#End Region

#Region "Status callback"

    ''' <summary>
    ''' Native-facing delegate built in SetCommDetails. Holding it in a field keeps the delegate
    ''' reachable by the garbage collector for as long as the library may call it.
    ''' </summary>
    Private MyStatusCallback As CommonLibrary.StatusCallback = Nothing

    ''' <summary>
    ''' Caller-supplied status hook. Returning False makes StatusCallbackMethod report 1 back to the
    ''' library; returning True reports 0.
    ''' </summary>
    Public Delegate Function StatusCallback(ByVal oldStatus As UInteger, ByVal newStatus As UInteger) As Boolean
    Private ParentStatusCallback As StatusCallback = Nothing
    ''' <summary>
    ''' Handle that pins this instance. Its IntPtr is passed to the library as user data, and
    ''' StaticStatusCallback turns it back into the object. Dispose frees it when allocated.
    ''' </summary>
    Private GCHandleThis As GCHandle

    ''' <summary>
    ''' Only stores the hook. It takes effect for native status events once SetCommDetails has
    ''' registered StaticStatusCallback with the library.
    ''' </summary>
    Public Sub SetStatusCallback(ByVal callback As StatusCallback)
        ParentStatusCallback = callback

    End Sub

    Public Function HasStatusCallback() As Boolean
        Return Not (ParentStatusCallback Is Nothing)
    End Function

#End Region


#Region "Expiration"


    ''' <summary>
    ''' Uses the single-argument GetProductLicenseSpecification(True), which returns the first
    ''' non-served record for this product and version, or Nothing. The expiration is formatted as a
    ''' short date in the current culture, so the text differs by locale. With no matching record,
    ''' or when loading fails, the result is an empty string.
    ''' </summary>
    Public ReadOnly Property Expiration() As String

        Get
            Dim pSpec As ProductLicenseSpecification = GetProductLicenseSpecification(True)
            If pSpec Is Nothing Then
                Return String.Empty
            Else
                Dim _ExpirationDate As Date = pSpec.GetExpirationDate()
                Return _ExpirationDate.ToString("d", System.Globalization.CultureInfo.CurrentCulture)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Write-only. The stored value is not read anywhere in this class.
    ''' </summary>
    Public WriteOnly Property ExpirationDate() As Date?
        Set(ByVal value As Date?)
            _expirationDate = value
        End Set

    End Property
    Private _expirationDate As Date? = Nothing


#End Region

#Region "Activation server (feature server)"



    ''' <summary>
    ''' Server address used for borrow and return and by SetCommDetails. BorrowLicense fills it with
    ''' a port@computer value only when it is still Nothing.
    ''' </summary>
    Public Property ActivationServer() As String
        Get
            Return _activationServer
        End Get
        Set(ByVal value As String)
            _activationServer = value
        End Set
    End Property
    Private _activationServer As String


#End Region

#Region "Communication type -- operations/license"

    Public Property CommunicationType() As CommunicationTypes
        Get
            Return _communicationType
        End Get
        Set(ByVal value As CommunicationTypes)
            _communicationType = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to the operations-server mode. In SetCommDetails, that is the only mode that
    ''' registers the status callback and proxy.
    ''' </summary>
    Private _communicationType As CommunicationTypes = CommunicationTypes.operationsServer

#End Region

#Region "Vendor dictionary"

    Public Property sVendorDataKey() As String
        Get
            Return _vendorDataKey
        End Get
        Set(ByVal value As String)
            _vendorDataKey = value
        End Set
    End Property
    ''' <summary>
    ''' Starts from the key stored in the project resources. Callers may replace it.
    ''' </summary>
    Private _vendorDataKey As String = My.Resources.VendorKey

    Public Property sVendorDataValue() As String
        Get
            Return _vendorDataValue
        End Get
        Set(ByVal value As String)
            _vendorDataValue = value
        End Set
    End Property
    Private _vendorDataValue As String = String.Empty


#End Region

#Region "Proxy support"

    ''' <summary>
    ''' Applied by SetCommDetails only in operations-server mode, and only when this host is
    ''' non-empty. The port and credentials below travel with it.
    ''' </summary>
    Public Property ProxyHost() As String
        Get
            Return _proxyHost
        End Get
        Set(ByVal value As String)
            _proxyHost = value
        End Set
    End Property
    Private _proxyHost As String

    Public Property ProxyPort() As Integer
        Get
            Return _proxyPort
        End Get
        Set(ByVal value As Integer)
            _proxyPort = value
        End Set
    End Property
    Private _proxyPort As Integer

    Public Property ProxyUserName() As String
        Get
            Return _proxyUserName
        End Get
        Set(ByVal value As String)
            _proxyUserName = value
        End Set
    End Property
    Private _proxyUserName As String

    Public Property ProxyPassword() As String
        Get
            Return _proxyPassword
        End Get
        Set(ByVal value As String)
            _proxyPassword = value
        End Set
    End Property
    Private _proxyPassword As String

#End Region

    ''' <summary>
    ''' Repairs local trusted storage first. Only if the repair reports success does it load the
    ''' valid records and reset the trial from the fixed trial file's contents. Success or any
    ''' exception is reported to the user in a message box, and nothing is returned.
    ''' </summary>
    Public Sub ResetTrialASR()
        Try
            Dim bResult As Boolean = False
            Dim oTrialLic As TrialLicensing = _preLocalActivation()
            ' The reset is skipped when repair returns False, but the success message is still
            ' shown afterwards.
            bResult = oTrialLic.RepairLocalTrustedStorage(oTrialLic.GetHandle())
            Dim StrASRFilename As String = "ZalviNex_STA_Trial.asr"
            If bResult Then
                Dim LicSpec As New LicenseSpecification(appLibrary)
                LicSpec.PopulateFromTrustedStorage()
                Dim strBufASRFromName As String

                ' GetBufferstringFromFile supplies the file contents as a string buffer, which the
                ' trial object consumes against the license-specification handle.
                strBufASRFromName = GetBufferstringFromFile(StrASRFilename)
                oTrialLic.ResetASRFromBuffer(LicSpec.GetHandle(), strBufASRFromName)
                LicSpec.Dispose()

            End If
            oTrialLic.Dispose()
            MsgBox("Reset trial ASR successful.")
        Catch ex As Exception
            MsgBox("Reset trial ASR Unsuccessful." & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shared entry point to the service installer. The constructor also calls the installer on
    ''' every construction.
    ''' </summary>
    Friend Shared Sub InstallService()
        ActivationServiceInstaller.Install()
    End Sub

    Public Sub UnInstallService()
        ActivationServiceInstaller.UnInstall()
    End Sub

    Private appLibrary As CommonLibrary

    ''' <summary>
    ''' Installs the activation service and creates the application library. Any exception is
    ''' swallowed, so appLibrary can remain Nothing, and every later call that builds license
    ''' objects from it would then fail.
    ''' </summary>
    Public Sub New()


        Try

            ActivationServiceInstaller.Install()


            appLibrary = CommonLibrary.CreateApplicationLibrary()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lists every record, valid or not, for this product. Same-version records are appended unless
    ''' they are served (borrowed) activations, and the scan stops after the first same-version
    ''' publisher activation. Records with a different version string are appended only if they are
    ''' numerically newer publisher activations, which also ends the scan. For example, with the
    ''' resource version "2.0", a record "3.0" of type publisherActivation is appended and stops the
    ''' loop. A record "2" fails the string-equality test, and then also fails the numeric
    ''' greater-than test, so it is silently skipped.
    ''' </summary>
    Public Function TrustedStorageContents() As String
        Dim spec As LicenseSpecification = GetLicenseSpecifications(False)
        Dim count As UInteger = spec.GetNumberProducts()
        Dim sb As New StringBuilder
        ' count is unsigned, but subtracting the Integer 1 widens to Long, so an empty
        ' specification gives an upper bound of -1 and the loop body never runs.
        For i As Integer = 0 To count - 1
            Dim product As ProductLicenseSpecification = spec.GetProduct(i)
            If product.GetProductId() = My.Resources.ProductID Then
                If product.GetProductVersionNo() = My.Resources.ProductLicenseVersion Then
                    If product.GetFulfillmentType() <> FulfillmentTypes.servedActivation Then
                        sb.AppendLine(product.ToString())
                        If product.GetFulfillmentType = FulfillmentTypes.publisherActivation Then
                            Exit For
                        End If
                    End If
                Else
                    If CDbl(product.GetProductVersionNo()) > CDbl(My.Resources.ProductLicenseVersion) Then
                        If product.GetFulfillmentType() = FulfillmentTypes.publisherActivation Then
                            sb.AppendLine(product.ToString())
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        spec.Dispose()
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Works like TrustedStorageContents, except that expired records are left out and served
    ''' activations of the same version are included. FULID is written for each same-version record,
    ''' so it ends up holding the last one visited before the loop exits. A fulfillment ID ending in
    ''' _TRIAL, compared case-insensitively, is reported as an empty string rather than the ID.
    ''' </summary>
    Public Function GetLicensDetails(ByRef FULID As String) As String
        Try
        Dim spec As LicenseSpecification = GetLicenseSpecifications(False)
        Dim count As UInteger = spec.GetNumberProducts()
        Dim sb As New StringBuilder
        For i As Integer = 0 To count - 1
            Dim product As ProductLicenseSpecification = spec.GetProduct(i)
            If product.GetProductId() = My.Resources.ProductID Then
                If product.GetProductVersionNo() = My.Resources.ProductLicenseVersion Then
                    If product.GetFulfillmentId.ToUpperInvariant.EndsWith("_TRIAL") Then
                        FULID = ""
                    Else
                        FULID = product.GetFulfillmentId
                    End If

                    If product.GetFulfillmentType() = FulfillmentTypes.servedActivation Then
                        If Not product.IsProductLicenseExpired Then
                            sb.AppendLine(product.ToString())
                        End If
                    Else
                        If Not product.IsProductLicenseExpired Then
                            sb.AppendLine(product.ToString())
                        End If
                        If product.GetFulfillmentType() = FulfillmentTypes.publisherActivation Then
                            Exit For
                        End If

                    End If
                Else
                    If CDbl(product.GetProductVersionNo()) > CDbl(My.Resources.ProductLicenseVersion) Then
                        If product.GetFulfillmentType() = FulfillmentTypes.publisherActivation Then
                            sb.AppendLine(product.ToString())
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        spec.Dispose()
        Return sb.ToString
        Catch ex As Exception
            ' No trusted storage can be read (no licensing library): no details.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Server-side variant of GetLicensDetails. It populates from the given server's trusted
    ''' storage with an empty entitlement ID and the caller's product ID. Unlike the local variant
    ''' it has no Try, so population or product errors reach the caller.
    ''' </summary>
    Public Function GetLicensDetailsForServer(ByRef FULID As String, ByRef PRoductID As String, ByRef oServer As String) As String
        Dim entitID As String = ""
        Dim spec As LicenseSpecification = GetLicenseSpecificationsForServer(False, entitID, PRoductID, oServer)
        Dim count As UInteger = spec.GetNumberProducts()
        Dim sb As New StringBuilder
        For i As Integer = 0 To count - 1
            Dim product As ProductLicenseSpecification = spec.GetProduct(i)
            If product.GetProductId() = My.Resources.ProductID Then
                If product.GetProductVersionNo() = My.Resources.ProductLicenseVersion Then

                    If product.GetFulfillmentId.ToUpperInvariant.EndsWith("_TRIAL") Then
                        FULID = ""
                    Else
                        FULID = product.GetFulfillmentId
                    End If


                    If product.GetFulfillmentType() = FulfillmentTypes.servedActivation Then
                        If Not product.IsProductLicenseExpired Then
                            sb.AppendLine(product.ToString())
                        End If
                    Else
                        If Not product.IsProductLicenseExpired Then
                            sb.AppendLine(product.ToString())
                        End If
                        If product.GetFulfillmentType() = FulfillmentTypes.publisherActivation Then
                            Exit For
                        End If

                    End If
                Else
                    If CDbl(product.GetProductVersionNo()) > CDbl(My.Resources.ProductLicenseVersion) Then
                        If product.GetFulfillmentType() = FulfillmentTypes.publisherActivation Then
                            sb.AppendLine(product.ToString())
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        spec.Dispose()
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Scans records of this product whose version is numerically equal to the resource version. A
    ''' publisherActivation with no expiration date ends the scan at once, with IsPermanent set True
    ''' and the default Date returned. Otherwise it returns the latest expiration among trial
    ''' records. For example, trials expiring in 10 and in 40 days yield the 40-day date. With
    ''' neither kind present, the default Date value comes back and IsPermanent stays False.
    ''' </summary>
    Private Function GetMaxExpirationDateOfSameVersion(ByVal olicenseSpec As LicenseSpecification, ByRef IsPermanent As Boolean) As Date
        Dim pProduct As ProductLicenseSpecification
        Dim ntypes As FulfillmentTypes
        Dim dtExpDate As New Date
        Dim isExpTimeSet As Boolean = False
        IsPermanent = False
        Dim count As UInteger = olicenseSpec.GetNumberProducts()
        For i As Integer = 0 To count - 1
            pProduct = olicenseSpec.GetProduct(i)
            ' The version test converts both sides to Double, so "2" and "2.0" count as the same
            ' version here, unlike the string comparisons used in the detail listings.
            If pProduct.GetProductId() = My.Resources.ProductID And CDbl(pProduct.GetProductVersionNo()) = CDbl(My.Resources.ProductLicenseVersion) Then
                ntypes = pProduct.GetFulfillmentType()
                Dim tempExp As Date? = pProduct.GetExpirationDate
                If tempExp Is Nothing Then
                    If ntypes = FulfillmentTypes.publisherActivation Then
                        IsPermanent = True
                        dtExpDate = Nothing
                        Exit For
                    End If

                Else
                    If ntypes = FulfillmentTypes.trial Then
                        If Not isExpTimeSet Then
                            dtExpDate = pProduct.GetExpirationDate
                            isExpTimeSet = True
                        Else
                            Dim dtE As Date = pProduct.GetExpirationDate
                            If dtE > dtExpDate Then
                                dtExpDate = dtE
                            End If
                        End If
                    End If
                End If

            End If
        Next

        Return dtExpDate

    End Function
    ''' <summary>
    ''' Removes every same-version publisher-activation and trial record for this product. Served
    ''' activations and records of other versions are left in storage. The bDeletedATrial local is
    ''' not used.
    ''' </summary>
    Public Sub DeleteFulfilmentRecord()

        Dim bDeletedATrial As Boolean = False
        Dim spec As LicenseSpecification = GetLicenseSpecifications(False)
        Dim count As UInteger = spec.GetNumberProducts()


        For i As Integer = 0 To count - 1
            Dim product As ProductLicenseSpecification = spec.GetProduct(i)
            If product.GetProductId() = My.Resources.ProductID Then
                If CDbl(product.GetProductVersionNo()) = CDbl(My.Resources.ProductLicenseVersion) Then
                    Dim nType As FulfillmentTypes = product.GetFulfillmentType()
                    If nType = FulfillmentTypes.publisherActivation Then
                        spec.DeleteFulfillmentRecord(product)
                    ElseIf nType = FulfillmentTypes.trial Then
                        spec.DeleteFulfillmentRecord(product)
                    End If

                End If
            End If
        Next
        spec.Dispose()


    End Sub
    ''' <summary>
    ''' Clean-up driven by GetMaxExpirationDateOfSameVersion. Here bDeletedATrial actually receives
    ''' that method's IsPermanent flag. When a permanent same-version activation exists, every
    ''' older-version record and every same-version trial is deleted. Otherwise older versions stay,
    ''' and only trials expiring before the latest trial date are removed. For example, trials
    ''' ending in 10 and 40 days leave just the 40-day one.
    ''' </summary>
    Public Sub DeleteTrialAndOldVersionFulfilmentRecords()
        Dim bDeletedATrial As Boolean = False
        Dim spec As LicenseSpecification = GetLicenseSpecifications(False)
        Dim count As UInteger = spec.GetNumberProducts()
        Dim MaxExpireT As Date = GetMaxExpirationDateOfSameVersion(spec, bDeletedATrial)
        For i As Integer = 0 To count - 1
            Dim product As ProductLicenseSpecification = spec.GetProduct(i)
            If product.GetProductId() = My.Resources.ProductID Then
                If CDbl(product.GetProductVersionNo()) < CDbl(My.Resources.ProductLicenseVersion) Then
                    If bDeletedATrial Then
                        spec.DeleteFulfillmentRecord(product)
                    End If
                ElseIf CDbl(product.GetProductVersionNo()) = CDbl(My.Resources.ProductLicenseVersion) Then
                    Dim nType As FulfillmentTypes = product.GetFulfillmentType()
                    If (nType = FulfillmentTypes.trial) Then
                        If bDeletedATrial Then
                            spec.DeleteFulfillmentRecord(product)
                        Else
                            ' Only reached for trial records without a permanent license. The
                            ' comparison is against the maximum trial expiration, so trials
                            ' sharing that latest date are all kept.
                            If CDate(product.GetExpirationDate()) < MaxExpireT Then
                                spec.DeleteFulfillmentRecord(product)
                            End If



                        End If
                    End If
                End If
            End If
        Next
        spec.Dispose()

    End Sub


    ''' <summary>
    ''' Returns the first record for this product and numeric version that is not a served
    ''' activation and whose kind and trust both match the request. IsTrialLicense selects trial
    ''' records only or non-trial records only. validOnly True requires fully trusted records, while
    ''' False requires records that are not fully trusted, so the two modes never return the same
    ''' record. When nothing matches, it throws ProductLicenseSpecificationNotFound instead of
    ''' returning Nothing, and callers rely on catching that.
    ''' </summary>
    Private Function GetProductLicenseSpecification(ByVal validOnly As Boolean, ByVal IsTrialLicense As Boolean) As ProductLicenseSpecification
        Dim spec As New LicenseSpecification(appLibrary)
        ' validOnly also decides how storage is loaded. True reads only valid records, and False
        ' reads all of them.
        spec = GetLicenseSpecifications(validOnly)
        Dim count As UInteger = spec.GetNumberProducts()
        Dim _FulfillmentId As String
        Dim _FeatureLines As String

        For i As Integer = 0 To count - 1
            Dim product As ProductLicenseSpecification = spec.GetProduct(i)
            Dim _FulfillmentType As FulfillmentTypes = product.GetFulfillmentType
            If product.GetProductId() = My.Resources.ProductID And CDbl(product.GetProductVersionNo()) = CDbl(My.Resources.ProductLicenseVersion) Then
                If _FulfillmentType = FulfillmentTypes.servedActivation Then
                    Continue For
                End If

                _FulfillmentId = product.GetFulfillmentId()
                _FeatureLines = product.GetFeatureLines()
                Dim _TrustFlags As TrustFlags = product.GetTrustFlags()
                If (_FulfillmentType = FulfillmentTypes.trial) Then
                    If (Not IsTrialLicense) Then Continue For
                ElseIf IsTrialLicense Then
                    Continue For
                End If
                If validOnly Then
                    If _TrustFlags <> TrustFlags.fullyTrusted Then Continue For
                ElseIf _TrustFlags = TrustFlags.fullyTrusted Then
                    Continue For
                End If


                Return product
            End If
        Next

        Throw New ProductLicenseSpecificationNotFound()
    End Function

    ''' <summary>
    ''' Same search as the two-argument GetProductLicenseSpecification, but without the trial
    ''' filter, so trial and non-trial records alike qualify. It is used as the fallback when no
    ''' non-trial record is found.
    ''' </summary>
    Private Function GetProductLicenseSpecificationForTrial(ByVal validOnly As Boolean) As ProductLicenseSpecification
        Dim spec As New LicenseSpecification(appLibrary)
        spec = GetLicenseSpecifications(validOnly)
        Dim count As UInteger = spec.GetNumberProducts()
        Dim _FulfillmentId As String
        Dim _FeatureLines As String

        For i As Integer = 0 To count - 1
            Dim product As ProductLicenseSpecification = spec.GetProduct(i)
            Dim _FulfillmentType As FulfillmentTypes = product.GetFulfillmentType
            If product.GetProductId() = My.Resources.ProductID And CDbl(product.GetProductVersionNo()) = CDbl(My.Resources.ProductLicenseVersion) Then
                If _FulfillmentType = FulfillmentTypes.servedActivation Then
                    Continue For
                End If

                _FulfillmentId = product.GetFulfillmentId()
                _FeatureLines = product.GetFeatureLines()
                Dim _TrustFlags As TrustFlags = product.GetTrustFlags()

                If validOnly Then
                    If _TrustFlags <> TrustFlags.fullyTrusted Then Continue For

                ElseIf _TrustFlags = TrustFlags.fullyTrusted Then
                    Continue For
                End If


                Return product
            End If
        Next

        Throw New ProductLicenseSpecificationNotFound()
    End Function
    ''' <summary>
    ''' Looser public lookup: the first record of this product and numeric version that is not a
    ''' served activation, regardless of trial status or trust flags. It returns Nothing both when
    ''' there is no match and on any exception.
    ''' </summary>
    Public Function GetProductLicenseSpecification(ByVal validOnly As Boolean) As ProductLicenseSpecification
        Try
        Dim spec As LicenseSpecification = GetLicenseSpecifications(validOnly)
        Dim count As UInteger = spec.GetNumberProducts()
        For i As Integer = 0 To count - 1
            Dim product As ProductLicenseSpecification = spec.GetProduct(i)
            If product.GetFulfillmentType() = FulfillmentTypes.servedActivation Then
                Continue For
            End If
            If product.GetProductId() = My.Resources.ProductID And CDbl(product.GetProductVersionNo()) = CDbl(My.Resources.ProductLicenseVersion) Then
                Return product
            End If
        Next
        Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads records from a server's trusted storage. With validOnly, a population failure is only
    ''' logged and the possibly empty specification is still returned. With all records requested,
    ''' failures propagate to the caller.
    ''' </summary>
    Private Function GetLicenseSpecificationsForServer(ByVal validOnly As Boolean, ByRef EntlID As String, ByRef pszProductID As String, ByVal Server As String) As LicenseSpecification
        Dim spec As LicenseSpecification = New LicenseSpecification(appLibrary)
        Log("GetLicenseSpecifications 2")

        If validOnly Then
            Try

                Log("GetLicenseSpecifications 3")
                spec.PopulateFromServerTrustedStorage(EntlID, pszProductID, Server)

            Catch ex As Exception
                Log("Excaption in GetLicenseSpecifications")
            End Try
        Else
            spec.PopulateAllFromServerTrustedStorage(EntlID, pszProductID, Server)
        End If
        Log("GetLicenseSpecifications 4")

        Return spec
    End Function


    ''' <summary>
    ''' Local counterpart of GetLicenseSpecificationsForServer with the same error rules. Valid-only
    ''' loading swallows failures after logging, while loading all records lets them propagate.
    ''' Every caller receives a new specification it is expected to dispose.
    ''' </summary>
    Private Function GetLicenseSpecifications(ByVal validOnly As Boolean) As LicenseSpecification
        Log("GetLicenseSpecifications")
        Dim spec As LicenseSpecification = New LicenseSpecification(appLibrary)
        Log("GetLicenseSpecifications 2")

        If validOnly Then
            Try

                Log("GetLicenseSpecifications 3")
                spec.PopulateFromTrustedStorage()
            Catch ex As Exception
                Log("Excaption in GetLicenseSpecifications")
            End Try
        Else
            spec.PopulateAllFromTrustedStorage()
        End If
        Log("GetLicenseSpecifications 4")

        Return spec
    End Function

    ''' <summary>
    ''' Creates a trial-licensing object bound to appLibrary. Callers dispose it.
    ''' </summary>
    Private Function _preLocalActivation() As TrialLicensing
        Dim oTrialLic As New TrialLicensing(appLibrary)
        Return oTrialLic
    End Function
    ''' <summary>
    ''' Same repair-then-load sequence as ResetTrialASR, but it adds the ASR named in the resources
    ''' instead of resetting one. It has no Try, so failures reach the caller.
    ''' </summary>
    Public Sub LocalActivate()
        Dim bResult As Boolean = False
        Dim oTrialLic As TrialLicensing = _preLocalActivation()
        bResult = oTrialLic.RepairLocalTrustedStorage(oTrialLic.GetHandle())
        Dim StrASRFilename As String = My.Resources.ASRFileName
        If bResult Then
            Dim LicSpec As New LicenseSpecification(appLibrary)
            LicSpec.PopulateFromTrustedStorage()
            Dim strBufASRFromName As String

            strBufASRFromName = GetBufferstringFromFile(StrASRFilename)
            oTrialLic.AddASRFromBuffer(LicSpec.GetHandle(), strBufASRFromName)
            LicSpec.Dispose()

        End If
        oTrialLic.Dispose()

    End Sub


    ''' <summary>
    ''' Returns whether repair is needed or not.
    ''' </summary>
    ''' <returns></returns>
    Public Function IsRepairNeeded() As Integer
        ' Looks for a non-trial record of this version that is not fully trusted. Returns -1 when
        ' that record is a publisher activation, meaning a repair is needed, and 0 in every other
        ' case, including the not-found exception.
        Try

            Dim spec As ProductLicenseSpecification = GetProductLicenseSpecification(False, False)
            If spec Is Nothing Then
                Return 0
            End If
            Dim fulfillmentType As FulfillmentTypes = spec.GetFulfillmentType()
            If fulfillmentType = FulfillmentTypes.publisherActivation Then
                Return -1
            End If

        Catch ex As Exception
            Return 0

        End Try
        Return 0
    End Function

    ''' <summary>
    ''' True only when a fully trusted, non-trial, non-served record of this version exists and is a
    ''' publisher activation. A not-found result or any error gives False.
    ''' </summary>
    Public Function IsProductActivated() As Boolean
        Try

            Dim spec As ProductLicenseSpecification = GetProductLicenseSpecification(True, False)
            If spec Is Nothing Then
                Return False
            End If
            Dim fulfillmentType As FulfillmentTypes = spec.GetFulfillmentType()
            If fulfillmentType = FulfillmentTypes.publisherActivation Then
                Return True
            End If

        Catch ex As Exception
            Return False

        End Try
        Return False
    End Function

    ''' <summary>
    ''' A permanent publisher activation of this version or newer overrides any trial, so it is
    ''' checked first. Otherwise the answer is True only for a fully trusted trial record of this
    ''' exact version.
    ''' </summary>
    Public Function IsTrialLicense() As Boolean
        If IsPermanentSALicenseExist() Then
            Return False
        End If
        Try

            Dim spec As ProductLicenseSpecification = GetProductLicenseSpecification(True, True)
            If spec Is Nothing Then
                Return False
            End If
            Dim fulfillmentType As FulfillmentTypes = spec.GetFulfillmentType()
            If fulfillmentType = FulfillmentTypes.trial Then
                Return True
            End If

        Catch ex As Exception
            Return False

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Passes the same dictionary to every matching record, so vendor data from several
    ''' same-version records accumulates in one dictionary, subject to how GetVendorDataByIndex
    ''' handles keys.
    ''' </summary>
    Public Sub GetVendorDictionary(ByRef oVEndorDict As Dictionary(Of String, String), ByVal ValidOnly As Boolean)
        Dim _spec As LicenseSpecification = GetLicenseSpecifications(ValidOnly)
        Dim count As UInteger = _spec.GetNumberProducts()
        For i As Integer = 0 To count - 1
            Dim product As ProductLicenseSpecification = _spec.GetProduct(i)
            If product.GetProductId() = My.Resources.ProductID And CDbl(product.GetProductVersionNo()) = CDbl(My.Resources.ProductLicenseVersion) Then
                product.GetVendorDataByIndex(oVEndorDict)
            End If
        Next
        _spec.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the raw vendor data of the first valid record for this product and version, or an
    ''' empty string when none exists. The specification is disposed on both exit paths.
    ''' </summary>
    Public Function GetVendorData() As String
        Dim _spec As LicenseSpecification = GetLicenseSpecifications(True)
        Dim count As UInteger = _spec.GetNumberProducts()
        For i As Integer = 0 To count - 1
            Dim product As ProductLicenseSpecification = _spec.GetProduct(i)
            If product.GetProductId() = My.Resources.ProductID And CDbl(product.GetProductVersionNo()) = CDbl(My.Resources.ProductLicenseVersion) Then
                Dim sVendorData As String = product.GetVendorData()
                _spec.Dispose()
                Return sVendorData
            End If
        Next
        _spec.Dispose()
        Return String.Empty
    End Function

    ''' <summary>
    ''' Copies the response into unmanaged ANSI memory via Marshal.StringToHGlobalAnsi and passes
    ''' that pointer to the transaction helper bound to the library handle. ErrMsg receives the
    ''' helper's error text. ProcessResponse below does exactly the same.
    ''' </summary>
    Public Function ProcessActivationResponse(ByVal response As String, ByRef ErrMsg As String) As Boolean
        Dim ActivationUtil As New ZalviNex_CompositeTranscation.compTranUtil(appLibrary.Handle, False)
        Return ActivationUtil.ProcessResponse(Marshal.StringToHGlobalAnsi(response), ErrMsg)
    End Function

    Public Function ProcessResponse(ByVal response As String, ByRef ErrMsg As String) As Boolean
        Dim ActivationUtil As New ZalviNex_CompositeTranscation.compTranUtil(appLibrary.Handle, False)
        Return ActivationUtil.ProcessResponse(Marshal.StringToHGlobalAnsi(response), ErrMsg)
    End Function

    ''' <summary>
    ''' Repair requests use the fulfillment ID of a non-trial record that is not fully trusted,
    ''' which is the kind of record IsRepairNeeded reports. The ID is empty if no such record
    ''' exists.
    ''' </summary>
    Public Function GenerateRepairRequest(ByVal oVendorDict As Dictionary(Of String, String)) As String
        Dim _FulfillmentID As String = GetProductFulfilmentID(False)
        Dim ActivationUtil As New ZalviNex_CompositeTranscation.compTranUtil(oVendorDict, appLibrary.Handle, False)
        Dim response As String = ActivationUtil.GenerateRequest(ZalviNex_CompositeTranscation.Action.repair, _FulfillmentID, String.Empty, String.Empty)
        Return response
    End Function

    ''' <summary>
    ''' Activation requests use the fulfillment ID of a fully trusted non-trial record. The ID is
    ''' empty when none is found.
    ''' </summary>
    Public Function GenerateActivationRequest(ByVal oVendorDict As Dictionary(Of String, String)) As String
        Dim _FulfillmentID As String = GetProductFulfilmentID(True)
        Dim ActivationUtil As New ZalviNex_CompositeTranscation.compTranUtil(oVendorDict, appLibrary.Handle, False)
        Dim response As String = ActivationUtil.GenerateRequest(ZalviNex_CompositeTranscation.Action.Activate, _FulfillmentID, String.Empty, String.Empty)
        ActivationUtil = Nothing

        Return response
    End Function

    ''' <summary>
    ''' Return requests first try a trusted non-trial fulfillment ID, then fall back to any trusted
    ''' record, trial records included.
    ''' </summary>
    Public Function GenerateReturnRequest(ByVal oVendorDict As Dictionary(Of String, String)) As String
        Dim _FulfillmentID As String = GetProductFulfilmentIDForTrial(True)

        Dim ActivationUtil As New ZalviNex_CompositeTranscation.compTranUtil(oVendorDict, appLibrary.Handle, False)
        Dim response As String = ActivationUtil.GenerateRequest(ZalviNex_CompositeTranscation.Action.Return, _FulfillmentID, String.Empty, String.Empty)
        Return response
    End Function

    ''' <summary>
    ''' Returns the fulfillment ID of the record picked by GetProductLicenseSpecification(ValidOnly,
    ''' False). The not-found exception, any other error, or a blank ID all produce an empty string.
    ''' </summary>
    Private Function GetProductFulfilmentID(ByVal ValidOnly As Boolean) As String

        Try
            Dim ProductLicenseSpecificationT As ProductLicenseSpecification = GetProductLicenseSpecification(ValidOnly, False)
            If (ProductLicenseSpecificationT IsNot Nothing) Then
                If ProductLicenseSpecificationT.GetProductId() = My.Resources.ProductID Then
                    If (ProductLicenseSpecificationT.GetProductVersionNo().Trim() = My.Resources.ProductLicenseVersion.Trim()) Then
                        If (ProductLicenseSpecificationT.GetFulfillmentId().Trim() <> "") Then
                            Return ProductLicenseSpecificationT.GetFulfillmentId()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' The inner Catch handles only the not-found case and retries with
    ''' GetProductLicenseSpecificationForTrial. The outer Catch turns any other failure, including a
    ''' failed retry, into an empty string.
    ''' </summary>
    Private Function GetProductFulfilmentIDForTrial(ByVal ValidOnly As Boolean) As String

        Try
            Try
                Dim ProductLicenseSpecificationT As ProductLicenseSpecification = GetProductLicenseSpecification(ValidOnly, False)
                If (ProductLicenseSpecificationT IsNot Nothing) Then
                    If ProductLicenseSpecificationT.GetProductId() = My.Resources.ProductID Then
                        If (ProductLicenseSpecificationT.GetProductVersionNo().Trim() = My.Resources.ProductLicenseVersion.Trim()) Then
                            If (ProductLicenseSpecificationT.GetFulfillmentId().Trim() <> "") Then
                                Return ProductLicenseSpecificationT.GetFulfillmentId()
                            End If
                        End If
                    End If
                End If
            Catch ex As ProductLicenseSpecificationNotFound

                Dim ProductLicenseSpecificationT As ProductLicenseSpecification = GetProductLicenseSpecificationForTrial(ValidOnly)
                If (ProductLicenseSpecificationT IsNot Nothing) Then
                    If ProductLicenseSpecificationT.GetProductId() = My.Resources.ProductID Then
                        If (ProductLicenseSpecificationT.GetProductVersionNo().Trim() = My.Resources.ProductLicenseVersion.Trim()) Then
                            If (ProductLicenseSpecificationT.GetFulfillmentId().Trim() <> "") Then
                                Return ProductLicenseSpecificationT.GetFulfillmentId()
                            End If
                        End If
                    End If
                End If
            End Try
        Catch ex As Exception
            Return String.Empty
        End Try
        Return String.Empty
    End Function
#Region "Borrow Return"

    ''' <summary>
    ''' Switches the thread culture and UI culture to en-US so that "dd-MMM-yyyy" produces English
    ''' month abbreviations for the borrow call. Both cultures are put back after the call
    ''' completes. Returns True on success. On an exception, it returns False with the message in
    ''' errMessage.
    ''' </summary>
    Public Function BorrowLicense(ByVal ExpireDate As Date, ByVal licenseVersion As String, ByRef errMessage As String) As Boolean
        Try

            Dim oBorrow As ActivationBorrow
            Dim culture As New System.Globalization.CultureInfo("en-US")
            Dim culture_Old As System.Globalization.CultureInfo = Nothing
            Dim cultureUI_Old As System.Globalization.CultureInfo = Nothing

            culture_Old = System.Threading.Thread.CurrentThread.CurrentCulture
            cultureUI_Old = System.Threading.Thread.CurrentThread.CurrentUICulture
            System.Threading.Thread.CurrentThread.CurrentCulture = culture
            System.Threading.Thread.CurrentThread.CurrentUICulture = culture

            Dim ExpireDateString As String = ExpireDate.ToString("dd-MMM-yyyy")
            oBorrow = New ActivationBorrow(appLibrary)
            If ActivationServer Is Nothing Then
                ' When no server has been set, one is built as port@computer from the lock
                ' settings on MLicenseCheck.oUtility. An empty but non-Nothing server string is
                ' left as it is.
                ActivationServer = MLicenseCheck.oUtility.LockServerPort & "@" & MLicenseCheck.oUtility.LockComputerName
            End If

            oBorrow.DoBorrow(ExpireDateString, licenseVersion, ActivationServer)
            oBorrow.Dispose()
            System.Threading.Thread.CurrentThread.CurrentCulture = culture_Old
            System.Threading.Thread.CurrentThread.CurrentUICulture = cultureUI_Old
        Catch ex As Exception
            errMessage = ex.Message
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Finds the first non-expired served (borrowed) record of this product at the current version
    ''' or higher. It fills the ID, version and a short-date expiry, appending " (*Broken*)" when
    ''' the record is not fully trusted. FulfilID and ProductVersion are left untouched when nothing
    ''' is found, and any error yields False with an empty ExpDate.
    ''' </summary>
    Public Function GetBorrowedProduct(ByRef FulfilID As String, ByRef ExpDate As String, ByRef ProductVersion As String) As Boolean
        Dim bHasBorrowedFeatures As Boolean = False
        ExpDate = String.Empty
        Try
            Dim spec As LicenseSpecification = GetLicenseSpecifications(False)
            Dim count As UInteger = spec.GetNumberProducts()
            For i As Integer = 0 To count - 1
                Dim product As ProductLicenseSpecification = spec.GetProduct(i)
                If product.GetFulfillmentType() = FulfillmentTypes.servedActivation Then
                    If product.GetProductId() = My.Resources.ProductID And CDbl(product.GetProductVersionNo()) >= CDbl(My.Resources.ProductLicenseVersion) Then
                        If product.IsProductLicenseExpired Then
                            Continue For
                        End If
                        FulfilID = product.GetFulfillmentId
                        Dim expiration As Date = product.GetExpirationDate()
                        ExpDate = expiration.ToString("d")
                        If product.GetTrustFlags() <> TrustFlags.fullyTrusted Then
                            ExpDate &= " (*Broken*)"
                        End If
                        ProductVersion = product.GetProductVersionNo()
                        bHasBorrowedFeatures = True
                        Exit For
                    End If
                End If
            Next
            spec.Dispose()
        Catch ex As Exception
            bHasBorrowedFeatures = False
            ExpDate = String.Empty
        End Try

        Return bHasBorrowedFeatures
    End Function
    ''' <summary>
    ''' Sends a return for the given fulfillment record to ActivationServer. It returns the borrow
    ''' object's result, with strErr filled either by that object or from a caught exception.
    ''' </summary>
    Public Function ReturnBorrowLicense(ByVal g_pszFRId As String, ByRef strErr As String) As Boolean
        Try
            If g_pszFRId Is String.Empty Then Return False
            Dim oBorrow As New ActivationBorrow(appLibrary)
            Dim Ret As Boolean = oBorrow.ReturnBorrow(g_pszFRId, ActivationServer, strErr)
            oBorrow.Dispose()

            Return Ret
        Catch ex As Exception
            strErr = ex.Message
            Return False
        End Try

    End Function

#End Region
    ''' <summary>
    ''' Configures the library before talking to a server. In operations-server mode it registers
    ''' StaticStatusCallback with a pinned handle to this instance as user data, and sets the proxy
    ''' when a host is given. In any other mode it just switches to license-server communication,
    ''' with no callback.
    ''' </summary>
    Private Sub SetCommDetails()

        appLibrary.SetActivationServer(ActivationServer)
        If CommunicationType = CommunicationTypes.operationsServer Then
            appLibrary.SetCommunicationType(Me.CommunicationType)
            MyStatusCallback = New CommonLibrary.StatusCallback(AddressOf StaticStatusCallback)
            ' Each call allocates a new handle into the same field. Dispose frees only the one
            ' currently held.
            GCHandleThis = GCHandle.Alloc(Me)
            appLibrary.SetStatusCallback(MyStatusCallback, GCHandle.ToIntPtr(GCHandleThis))

            If Not String.IsNullOrEmpty(ProxyHost) Then
                appLibrary.SetProxy(ProxyHost, ProxyPort, ProxyUserName, ProxyPassword)
            End If
        Else
            appLibrary.SetCommunicationType(CommunicationTypes.licenseServer)
        End If


    End Sub
    ''' <summary>
    ''' Translates the caller's Boolean hook into the library's numeric reply. It returns 1 only
    ''' when a registered hook returns False, and 0 otherwise, including when no hook is registered.
    ''' </summary>
    Private Function StatusCallbackMethod(ByVal oldStatus As UInteger, ByVal newStatus As UInteger) As UInteger
        If ParentStatusCallback IsNot Nothing Then
            If (Not ParentStatusCallback.Invoke(oldStatus, newStatus)) Then
                Return 1
            End If
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Entry point handed to the native library. It recovers the instance from the GCHandle pointer
    ''' passed as user data, so it needs the handle from SetCommDetails to still be allocated when
    ''' the library calls it.
    ''' </summary>
    Friend Shared Function StaticStatusCallback(ByVal userData As IntPtr, ByVal oldStatus As UInteger, ByVal newStatus As UInteger) As UInteger
        Dim d As ActivationUtility = DirectCast(GCHandle.FromIntPtr(userData).Target, ActivationUtility)
        Return d.StatusCallbackMethod(oldStatus, newStatus)
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Managed cleanup runs only for an explicit Dispose. It disposes the library session and frees
    ''' the callback handle if one was allocated. After this, any method that builds objects from
    ''' appLibrary can no longer be used.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

                If Not (Me.appLibrary Is Nothing) Then
                    Me.appLibrary.Dispose()
                End If

                If GCHandleThis.IsAllocated Then
                    GCHandleThis.Free()
                End If

            End If

        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Returns the first fully trusted publisher-activation record of this product at the current
    ''' version or any newer one, or Nothing. Newer versions count as permanent licenses here.
    ''' </summary>
    Public Function GetPermanentSALicense() As ProductLicenseSpecification
        Dim spec As New LicenseSpecification(Me.appLibrary)

        spec = GetLicenseSpecifications(True)
        Dim count As UInteger = spec.GetNumberProducts()
        Dim ntypes As FulfillmentTypes
        If (count > 0) Then
            Dim i As Integer
            For i = 0 To count - 1
                Dim product As ProductLicenseSpecification = spec.GetProduct(i)
                ntypes = product.GetFulfillmentType()
                If product.GetProductId() = My.Resources.ProductID And CDbl(product.GetProductVersionNo()) >= CDbl(My.Resources.ProductLicenseVersion) Then
                    If ntypes = FulfillmentTypes.publisherActivation Then
                        If (product.GetTrustFlags() = TrustFlags.fullyTrusted) Then
                            Return product
                        End If
                    End If
                End If
            Next
        End If


        Return Nothing


    End Function
    ''' <summary>
    ''' Boolean form of GetPermanentSALicense with the same rules. Any exception, including a failed
    ''' load, results in False.
    ''' </summary>
    Public Function IsPermanentSALicenseExist() As Boolean
        Log("Start IsPermanentSALicenseExist")


        Dim bExist As Boolean = False
        Try
            Dim spec As New LicenseSpecification(Me.appLibrary)

            spec = GetLicenseSpecifications(True)
            If spec Is Nothing Then
                Return False
            End If
            Dim count As UInteger = spec.GetNumberProducts()
            Dim ntypes As FulfillmentTypes
            If (count > 0) Then
                Dim i As Integer
                For i = 0 To count - 1
                    Dim product As ProductLicenseSpecification = spec.GetProduct(i)
                    ntypes = product.GetFulfillmentType()
                    If product.GetProductId() = My.Resources.ProductID And CDbl(product.GetProductVersionNo()) >= CDbl(My.Resources.ProductLicenseVersion) Then
                        If ntypes = FulfillmentTypes.publisherActivation Then
                            If (product.GetTrustFlags() = TrustFlags.fullyTrusted) Then
                                bExist = True
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            spec.Dispose()
        Catch

        End Try

        Return bExist

    End Function

    ''' <summary>
    ''' True when a valid-population record of this product has a strictly newer version and is a
    ''' publisher activation. Unlike GetPermanentSALicense, trust flags are not checked here.
    ''' </summary>
    Public Function IsNewerVersionSALicense() As Boolean
        Try
        Dim spec As New LicenseSpecification(Me.appLibrary)

        spec = GetLicenseSpecifications(True)
        Dim bReturn As Boolean = False
        Dim count As UInteger = spec.GetNumberProducts()
        Dim ntypes As FulfillmentTypes
        If (count > 0) Then
            Dim i As Integer
            For i = 0 To count - 1
                Dim product As ProductLicenseSpecification = spec.GetProduct(i)
                ntypes = product.GetFulfillmentType()
                If product.GetProductId() = My.Resources.ProductID And CDbl(product.GetProductVersionNo()) > CDbl(My.Resources.ProductLicenseVersion) Then
                    If ntypes = FulfillmentTypes.publisherActivation Then
                        bReturn = True
                        Exit For
                    End If

                End If
            Next
        End If

        spec.Dispose()
        Return bReturn


        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs the managed cleanup and then tells the garbage collector no finalizer call is needed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose() above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
End Namespace
