' Wraps a remote HyDraw data service so that each remote operation becomes a method returning a
' DataTable, a string, a flag or a model object. Every method that reaches the service first runs
' ProxyChecking, which adjusts the process-wide web proxy and the Expect100Continue setting. In
' the usual pattern, the method then builds a configured client, sets the fixed service
' credentials, opens the client, makes one call and closes the client in a Finally block. Open or
' call failures are reported through ProcessServiceException and end in a Nothing, False or zero
' result. Search methods first rewrite the numeric bounds in their criteria arrays to a
' '.'-decimal form with ConvertToDoubleFromLocalToEnglish. GetLnkedDocs and GetModelProperties
' reshape the returned table into linked-document or property objects.
Imports System.ServiceModel
Imports RenneRo

Imports HyDrawCAD2021_Utility.CUtility
Imports HyDrawSystem
Imports HyDrawSystem.Utilities

Public Class HyDrawComponentDataService

    ''' <summary>
    ''' Per-instance resource manager; its current culture is turned into a string and sent with
    ''' GetCompTypeIDFromCompType and GetComponentTypesWithSymbol.
    ''' </summary>
    Dim oResManager As RenneRo.ResManager = New RenneRo.ResManager
    Dim MsgCaption As String = oResManager.GetString("FluidpowertoolsComDataService")
    ''' <summary>
    ''' Fixed service user name and password, set on every client's ClientCredentials before Open,
    ''' including the probe client in ProxyChecking.
    ''' </summary>
    Private Const userName As String = "HyDrawUser"
    Private Const passWord As String = "<service-password>"

    Public Shared Sub Log(ByVal str As String)

    End Sub

    ''' <summary>
    ''' Central error sink: each service method passes any exception caught at open or call time
    ''' here, then converts the failure into its own empty result instead of rethrowing.
    ''' </summary>
    Private Sub ProcessServiceException(ByVal Ex As Exception)
        Dim ex1 As New HyDrawCAD_Exception.HyDrawException
        ex1.ProcessServiceException(Ex, False)
        ex1 = Nothing
    End Sub
    ''' <summary>
    ''' Shows the pattern that most service methods repeat. ProxyChecking runs, then a client is
    ''' opened, then one service call is made, then the client is closed. A failure at open returns
    ''' Nothing before the call block runs. A failure during the call returns Nothing after the
    ''' Finally cleanup. Callers therefore must treat Nothing as "service unavailable or call
    ''' failed", which is distinct from an empty table.
    ''' </summary>
    Function GetComponentTypesWithComponentData(ByVal HyDrawSerialNo As String, ByVal IsUserOnlineData As Boolean) As DataTable
        ' Runs before the client is built, so any proxy or Expect100Continue change made there is
        ' already in effect when this connection is created.
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            ' Credentials are assigned before Open because WCF makes ClientCredentials read-only
            ' once the client has opened.
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ' Returning here skips the later Try/Finally entirely, so no Close is attempted on a
            ' client whose Open failed.
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            ' The empty table built on the previous line is discarded; the caller gets exactly
            ' what the service returns, which may itself be Nothing.
            _dataTable = client.GetComponentTypesWithComponentDataNew(HyDrawSerialNo, IsUserOnlineData)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            ' Finally runs after the Return value above has been computed, so closing cannot
            ' change the result. Only a Created or Opened client is closed; a Faulted one is left
            ' alone. Exceptions from Close are swallowed so that cleanup never replaces the
            ' returned table or the reported error.
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function
    ''' <summary>
    ''' Same open/call/close pattern as GetComponentTypesWithComponentData, but it fetches the
    ''' manufacturer table for the given serial number and data-source flag.
    ''' </summary>
    Function GetManufacturersService(ByVal HyDrawSerialNo As String, ByVal IsUserOnlinedata As Boolean) As DataTable
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            _dataTable = client.GetManufacturersWithComponentDataNew(HyDrawSerialNo, IsUserOnlinedata)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function
    ''' <summary>
    ''' Search entry point. The criteria array is normalised to a '.'-decimal form before anything
    ''' touches the network, so the service receives numbers in one format whatever the user's
    ''' culture. The conversion writes into the caller's array, because the array reference is
    ''' shared even though it is passed ByVal.
    ''' </summary>
    Function GetLinkedCompDataService(ByVal SerialNo As String, ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal SearchCiteria() As String, ByVal SearchCondition() As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByRef MaxData As Integer, ByVal IsUserOnlineData As Boolean, ByVal DiskID As String) As DataTable
        '------------Convert to English-------------
        If Not SearchCiteria Is Nothing Then
            ' SearchCiteria is read as consecutive triples. The first item of each triple is left
            ' alone, and the next two are treated as numeric bounds. For a length of 6, i takes
            ' the values 0 and 3, and indexes 1, 2, 4 and 5 are converted. The length must be a
            ' multiple of three, because i+1 and i+2 are read on every step.
            For i As Integer = 0 To SearchCiteria.Length - 1 Step 3
                SearchCiteria(i + 1) = ConvertToDoubleFromLocalToEnglish(SearchCiteria(i + 1))
                SearchCiteria(i + 2) = ConvertToDoubleFromLocalToEnglish(SearchCiteria(i + 2))
            Next
        End If
        '-------------------------------------------
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            ' Sends the already converted criteria together with the untouched SearchCondition
            ' array; MaxData is passed through to the service call unchanged by this method.
            _dataTable = client.GetLinkedCompDataNew2020(SerialNo, compTypeId, manufacturer, modelCode, symbolName, libraryID, SearchCiteria, SearchCondition, UnitType, MaxData, IsUserOnlineData, DiskID)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same criteria normalisation and call pattern as GetLinkedCompDataService, without a
    ''' component type id, calling the symbol-oriented service operation.
    ''' </summary>
    Function GetLinkedSymbolData2020(ByVal SerialNo As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal SearchCiteria() As String, ByVal SearchCondition() As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByRef MaxData As Integer, ByVal IsUserOnlineData As Boolean, ByVal DiskID As String) As DataTable
        '------------Convert to English-------------
        If Not SearchCiteria Is Nothing Then
            ' The triples rule is the same here: an element count of 3 converts indexes 1 and 2
            ' only, and the element at index 0 keeps its original text.
            For i As Integer = 0 To SearchCiteria.Length - 1 Step 3
                SearchCiteria(i + 1) = ConvertToDoubleFromLocalToEnglish(SearchCiteria(i + 1))
                SearchCiteria(i + 2) = ConvertToDoubleFromLocalToEnglish(SearchCiteria(i + 2))
            Next
        End If
        '-------------------------------------------
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            _dataTable = client.GetLinkedSymbolData2020(SerialNo, manufacturer, modelCode, symbolName, libraryID, SearchCiteria, SearchCondition, UnitType, MaxData, IsUserOnlineData, DiskID)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Looks up the symbol names for a base model through the usual open/call/close pattern; it has
    ''' no criteria array, so no number conversion happens.
    ''' </summary>
    Function GetSymbolNamesFromBaseModelServices(ByVal baseModel As String, ByVal HyDrawSerialNo As String, ByVal IsUserOnlineData As Boolean, ByVal DiskID As String) As DataTable
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            _dataTable = client.GetSymbolNamesFromBaseModelNew(baseModel, HyDrawSerialNo, IsUserOnlineData, DiskID)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function
    ''' <summary>
    ''' Same as GetSymbolNamesFromBaseModelServices, but keyed by model code instead of base model.
    ''' </summary>
    Function GetSymbolNamesFromModelCodeServices(ByVal modelCode As String, ByVal HyDrawSerialNo As String, ByVal IsUserOnlineData As Boolean, ByVal DiskID As String) As DataTable
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            _dataTable = client.GetSymbolNamesFromModelCodeNew(modelCode, HyDrawSerialNo, IsUserOnlineData, DiskID)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Database search with the same triple-based criteria normalisation. SearchBy and MaxData are
    ''' ByRef parameters passed straight into the service call, while ComponentTypeId here is an
    ''' Integer rather than a string.
    ''' </summary>
    Function GetSearchDataBaseModelServices(ByVal SerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal SearchCriteria() As String, ByRef SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal SearchCondition() As String, ByRef MaxData As Integer, ByVal IsUserOnlineData As Boolean, ByVal DiskID As String) As DataTable
        '------------Convert to English-------------
        If Not SearchCriteria Is Nothing Then
            ' The conversion mutates SearchCriteria in place before ProxyChecking runs; an
            ' exception here is not caught by this method.
            For i As Integer = 0 To SearchCriteria.Length - 1 Step 3
                SearchCriteria(i + 1) = ConvertToDoubleFromLocalToEnglish(SearchCriteria(i + 1))
                SearchCriteria(i + 2) = ConvertToDoubleFromLocalToEnglish(SearchCriteria(i + 2))
            Next
        End If
        '-------------------------------------------
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            _dataTable = client.GetSearchDataBaseModelNew2021(SerialNo, ComponentTypeId, manufacturer, modelCode, SearchCriteria, SearchBy, ApplicationID, UnitType, SearchCondition, MaxData, IsUserOnlineData, DiskID)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fetches a named master table filtered by model family. Only the family and table name go to
    ''' the service; no serial number or data-source flag is sent.
    ''' </summary>
    Function GetMasterTableByModelFamily(ByVal oModelFamily As String, ByVal oTableName As String) As DataTable
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            _dataTable = client.GetMasterTableByModelFamily(oModelFamily, oTableName)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function
    ''' <summary>
    ''' Counterpart of GetMasterTableByModelFamily that filters by component type instead of model
    ''' family.
    ''' </summary>
    Function GetMasterTableByComponentType(ByVal CompType As String, ByVal oTableName As String) As DataTable
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            _dataTable = client.GetMasterTableByComponentType(CompType, oTableName)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fetches the models linked to a base model. It normalises the criteria triples the same way
    ''' as the other search methods and passes the converted array to the service.
    ''' </summary>
    Function GetModelsLinkedByModelFamilyServices(ByVal SerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal SearchCondition() As String, ByRef MaxData As Integer, ByVal IsUserOnlineData As Boolean, ByVal DiskID As String) As DataTable
        '------------Convert to English-------------
        If Not SearchCriteria Is Nothing Then
            For i As Integer = 0 To SearchCriteria.Length - 1 Step 3
                SearchCriteria(i + 1) = ConvertToDoubleFromLocalToEnglish(SearchCriteria(i + 1))
                SearchCriteria(i + 2) = ConvertToDoubleFromLocalToEnglish(SearchCriteria(i + 2))
            Next
        End If
        '-------------------------------------------
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            _dataTable = client.GetModelsLinkedByModelFamilyNew2020(SerialNo, ComponentTypeId, manufacturer, BaseModel, SearchCriteria, ApplicationID, UnitType, SearchCondition, MaxData, IsUserOnlineData, DiskID)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fetches the linked-document table for a model and turns it into a string through
    ''' ComponentData.GetDataSheet. On any open or call failure it returns Nothing without reaching
    ''' that conversion.
    ''' </summary>
    Function GetDataSheet(ByVal SerialNo As String, ByVal modelCode As String, ByVal IsUserOnlineData As Boolean) As String
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        Dim dt As DataTable
        'Call webservice method from client connection
        Try
            ' This is the same service operation that GetLnkedDocs uses; the two methods differ
            ' only in how they shape the resulting table.
            dt = client.GetLinkDocsNew(SerialNo, modelCode, IsUserOnlineData)
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
        ' Reached only when both open and call succeeded; dt is passed on as received, even if the
        ' service returned Nothing.
        Return HyDrawCAD_DataInterface.ComponentData.GetDataSheet(dt)
    End Function

    ''' <summary>
    ''' Builds a LinkedData from the linked-document table. A service failure returns Nothing. A
    ''' successful call with a Nothing or empty table still returns a LinkedData, but its
    ''' LinkedDocuments is left as Nothing rather than as an empty collection.
    ''' </summary>
    Function GetLnkedDocs(ByVal SerialNo As String, ByVal modelCode As String, ByVal IsUserOnlineData As Boolean) As HyDrawSystem.LinkedData
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        Dim dt As DataTable
        'Call webservice method from client connection
        Try
            dt = client.GetLinkDocsNew(SerialNo, modelCode, IsUserOnlineData)
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try

        Dim linkedDoc As HyDrawSystem.LinkedDocument
        Dim linkedDocs As HyDrawSystem.LinkedDocuments = Nothing
        ' LinkedDocuments is created only once at least one row exists, so callers must test
        ' LinkedDocuments for Nothing before enumerating it.
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                linkedDocs = New HyDrawSystem.LinkedDocuments()
                For index As Integer = 0 To dt.Rows.Count - 1
                    linkedDoc = New HyDrawSystem.LinkedDocument
                    ' The columns are read by position: 1 is the file name, 2 the description, 3
                    ' the folder, 4 the parent directory and 5 the online flag. Column 0 is never
                    ' read. These cells are assigned straight to strings and a Boolean, so they
                    ' must not hold DBNull.
                    linkedDoc.FileName = dt.Rows(index).Item(1) 'Filename
                    linkedDoc.Description = dt.Rows(index).Item(2) 'Description
                    Dim filePath As String = dt.Rows(index).Item(3) 'Folder path
                    Dim ParentDir As String = dt.Rows(index).Item(4) 'Parent directory
                    Dim bIsUserOnline As Boolean = CBool(dt.Rows(index).Item(5)) 'Is user online data

                    ' Local data joins the parent and the folder with a backslash, adding one only
                    ' when the folder lacks it. For example, "base" and "sub" give "base\sub", and
                    ' "base" and "\sub" also give "base\sub".
                    If Not bIsUserOnline Then
                        If Not filePath.StartsWith("\") Then
                            linkedDoc.FolderPath = ParentDir + "\" + filePath
                        Else
                            linkedDoc.FolderPath = ParentDir + filePath
                        End If


                    Else
                        ' Online data uses '/' as the separator instead. For example, "root" and
                        ' "docs" give "root/docs", and "root" and "/docs" give "root/docs". Only
                        ' the folder's leading character is checked, so a trailing separator on
                        ' ParentDir would be doubled.
                        If Not filePath.StartsWith("/") Then
                            linkedDoc.FolderPath = ParentDir + "/" + filePath
                        Else
                            linkedDoc.FolderPath = ParentDir + filePath
                        End If

                    End If
                    linkedDocs.Add(linkedDoc)
                Next
            End If
        End If
        ' The wrapper is always returned on this path, so a Nothing result from the method means
        ' the service call itself failed.
        Dim linkedData As New HyDrawSystem.LinkedData
        linkedData.LinkedDocuments = linkedDocs
        Return linkedData
    End Function

    ''' <summary>
    ''' Checks a serial number with the service. The subscription flag and dates come back through
    ''' the ByRef parameters filled by the service call. ExceptionOccured separates a connection or
    ''' call failure from a genuine "not valid" answer, since both return False.
    ''' </summary>
    Function ValidateSerialNo(ByVal serialNumber As String, ByRef SubscriptionExpired As Boolean, ByRef ExceptionOccured As Boolean, ByRef SubscriptionStartDate As Date, ByRef SubscriptionExpiryDate As Date) As Boolean
        ProxyChecking()
        ' Cleared first so that a successful run never leaves a stale True from an earlier call.
        ExceptionOccured = False
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ' Open failure: the flag is set before reporting, and False is returned without the
            ' subscription outputs being touched.
            ExceptionOccured = True
            ProcessServiceException(ex)
            Return False
        End Try

        'Call webservice method from client connection

        Try
            ' The service's Boolean is returned directly. The Finally block still closes the
            ' client after this value has been taken.
            Return client.ValidateUserBySerialNumber(serialNumber, SubscriptionExpired, SubscriptionStartDate, SubscriptionExpiryDate)
        Catch ex As Exception
            ExceptionOccured = True
            ProcessServiceException(ex)
            Return False
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function
    ''' <summary>
    ''' Returns the list of users holding licences for the serial number, or Nothing when anything
    ''' fails. Unlike most methods here, it does not return early when Open fails.
    ''' </summary>
    Function UserLicenseUsed(ByVal serialNumber As String, ByRef ExceptionOccured As Boolean) As String()
        ProxyChecking()
        ' Initialised to Nothing because the method continues past the open block even after a
        ' failure, and later code reads client.
        Dim client As HyDrawDataService.HyDrawDataServiceClient = Nothing
        ExceptionOccured = False

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ExceptionOccured = True
            ' No Return here: ExceptionOccured records the failure and execution falls through to
            ' the call block, which will also fail and leave UsersList as Nothing.
            ProcessServiceException(ex)
        End Try

        'Call webservice method from client connection
        Dim UsersList As String() = Nothing
        Try
            UsersList = client.UserLicenseUsed(serialNumber)
        Catch ex As Exception
            ExceptionOccured = True
            ProcessServiceException(ex)
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try

        ' Nothing means failure, and ExceptionOccured tells the caller so; otherwise this is the
        ' service's array as received.
        Return UsersList

    End Function
    ''' <summary>
    ''' Asks the service whether per-user online data exists for the serial number. An empty serial,
    ''' an open failure or a call failure all return False.
    ''' </summary>
    Function ISUserDataAvailable(ByVal serialNumber As String) As Boolean
        ' Short-circuits before ProxyChecking, so an empty serial costs no proxy setup and no
        ' network round trip.
        If serialNumber Is String.Empty Then
            Return False
        End If
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient
        Dim ret As Boolean

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return False
        End Try

        'Call webservice method from client connection
        Try
            ret = client.IsUserOnlineDataAvailable(serialNumber)
        Catch ex As Exception
            ProcessServiceException(ex)
            Return False
        Finally
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
        ' Holds the service answer only if the call succeeded, because the failure paths return
        ' False from inside the Try.
        Return ret
    End Function
    ''' <summary>
    ''' Converts the model data table into a ModelData. Each column after the first becomes one
    ''' property, named by the column and its caption and valued from the first row. A service
    ''' failure or a Nothing table gives Nothing.
    ''' </summary>
    Function GetModelProperties(ByVal SerialNo As String, ByVal modelCode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal ISUserOnlineData As Boolean) As HyDrawSystem.ModelData
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        Dim dt As DataTable
        'Call webservice method from client connection
        Try
            dt = client.GetModelDataNew(SerialNo, modelCode, UnitType, ISUserOnlineData)
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try

        ' Only Nothing is guarded against. The loop reads row 0, so a non-Nothing table with no
        ' rows throws instead of returning Nothing.
        If Not dt Is Nothing Then
            Dim modelData As New HyDrawSystem.ModelData
            Dim propertySpec As HyDrawSystem.PropertySpec
            ' Starts at column 1, so column 0 never becomes a property. A table with columns 0 to
            ' 3 yields three properties, taken from columns 1, 2 and 3.
            For index As Integer = 1 To dt.Columns.Count - 1
                propertySpec = New HyDrawSystem.PropertySpec
                propertySpec.InternalName = dt.Columns(index).ColumnName
                propertySpec.Name = dt.Columns(index).Caption
                ' Values are stored as text via ToString, so a DBNull cell becomes an empty string
                ' rather than failing.
                propertySpec.Value = dt.Rows(0)(index).ToString()
                modelData.AddProperty(propertySpec)
            Next
            Return modelData
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Prepares the process-wide HTTP settings before each service call. It reads the saved proxy
    ''' settings. When the proxy is disabled, it may attach credentials to the existing default
    ''' proxy. When the proxy is enabled, it probes the service and installs an explicit proxy only
    ''' if the probe fails with a protocol or endpoint error. Last, it turns off Expect100Continue.
    ''' It has no return value: all its effects go into static System.Net state shared by every
    ''' later request.
    ''' </summary>
    Sub ProxyChecking()
        Dim cu As HyDrawCAD2021_Utility.CUtility

        Dim strServerName As String = "" 'Web Proxy server name
        Dim strPort As String = "" ' Web Proxy port number
        Dim strDomain As String = "" 'Web proxy domain name
        Dim strUserName As String = "" 'Proxy username
        Dim strPassword As String = "" 'Proxy password
        Dim bIsProxyEnabled As Boolean = False 'Proxy Enabled/ DIsabled flag
        Dim bIsCredentialsReq As Boolean = True ' Is Credential Required
        Dim serverUri As String = ""
        Dim IsServerAddressIncorrect As Boolean = False
        Dim flagOrNot As Boolean = False

        'Code for handling proxy and NTLM negotiation in HTTP protocol

        Try
            cu = New HyDrawCAD2021_Utility.CUtility() 'Instantiate an object of Cad utility dll to use reading proxy setting method
            ' Fills the local variables through ByRef parameters. strPassword is not among the
            ' parameters and keeps its initial value.
            cu.ReadProxySettings(strServerName, strPort, strDomain, strUserName, bIsProxyEnabled, bIsCredentialsReq) 'Read the settings saved in xml file with the help of reading proxy setting function
            cu = Nothing
        Catch ex As Exception
            ' If reading fails, the proxy is treated as disabled. bIsCredentialsReq keeps its True
            ' default unless the reader had already changed it, so the credentials step below can
            ' still run with whatever values were read.
            bIsProxyEnabled = False
        End Try

        If Not bIsProxyEnabled Then
            ' Check user option on creadentials.
            If bIsCredentialsReq Then
                'Set proxy credentials if end Username is supplied
                Dim cred As New Net.NetworkCredential(strDomain, strUserName)
                ' This mutates the credentials of the shared default proxy object, so it affects
                ' every WebRequest in the process, not only this service.
                System.Net.WebRequest.DefaultWebProxy.Credentials = cred
            End If
        Else
            ' A throwaway client used purely as a connectivity probe, to decide whether an
            ' explicit proxy must be installed.
            Dim myService As HyDrawDataService.HyDrawDataServiceClient = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            'Open conection and ignore exceptions occured
            Dim isOnline As Boolean = True

            Try
                ' With no client available, the whole Windows Forms application is told to exit
                ' and no proxy change is made.
                If myService Is Nothing Then
                    System.Windows.Forms.Application.Exit()
                    Exit Sub
                End If
            Catch ex As NullReferenceException
                System.Windows.Forms.Application.Exit()
                Exit Sub
            End Try

            ' The probe opens with the same fixed service credentials as the real calls, so a
            ' credential failure is not mistaken for a proxy failure.
            Try
                myService.ClientCredentials.UserName.UserName = userName
                myService.ClientCredentials.UserName.Password = passWord
                myService.Open()
                isOnline = True
            Catch ex As Exception
                ' Matching is done by the simple type name, so any exception class named
                ' ProtocolException or EndpointNotFoundException sets the flag; all other failures
                ' leave the default proxy as it is.
                If ex.GetType().Name = "ProtocolException" Or ex.GetType().Name = "EndpointNotFoundException" Then
                    flagOrNot = True
                End If
            Finally 'Close conection and ignore exception occured
                ' Closes the probe client if its Open succeeded or never moved it past Created; a
                ' faulted probe is not closed.
                If myService.State = CommunicationState.Created Or myService.State = CommunicationState.Opened Then
                    myService.Close()
                End If
            End Try

            ' Reached only after the probe failed in one of the two recognised ways; a successful
            ' probe keeps the system default proxy.
            If flagOrNot Then
                ' The Boolean is compared with 0, so this branch runs when credentials are not
                ' required. It blanks the domain and user so that the credential built below is
                ' empty.
                If bIsCredentialsReq = 0 Then
                    strDomain = ""
                    strUserName = ""
                Else

                End If
                'Check if server address is proper

                If strServerName.Contains("http://") Then
                    serverUri = strServerName + ":" + strPort + "/"
                Else
                    serverUri = "http://" + strServerName + ":" + strPort + "/"
                End If

                Dim url As Uri = New Uri(serverUri)
                ' The True argument makes local addresses bypass this proxy.
                Dim proxyObj As System.Net.WebProxy = New Net.WebProxy(url, True) 'Object of proxy class initialisation with proxy address and true indicates bypass proxy server for local addresses
                ' The NetworkCredential is built from the domain and user name read from settings
                ' and attached to the new proxy. That proxy then becomes
                ' WebRequest.DefaultWebProxy for the whole process.
                Dim cred As System.Net.NetworkCredential = New Net.NetworkCredential(strDomain, strUserName) 'is the credential required to access the web proxy server
                'Pass the authentication to the proxy server object
                proxyObj.Credentials = cred
                'Set the web request object
                'proxyobj will attempt to pass a NTLM handshake containing the user's security credentials
                System.Net.WebRequest.DefaultWebProxy = proxyObj 'This code take care on served NTLM challenge
            End If
        End If

        'Turn off the Expect: 100-continue behaviour
        If System.Net.ServicePointManager.Expect100Continue Then
            ' Disabling the "Expect: 100-continue" handshake is process-wide through
            ' ServicePointManager, so request bodies are sent without waiting for an interim 100
            ' response.
            System.Net.ServicePointManager.Expect100Continue = False
        End If

    End Sub
    ''' <summary>
    ''' Reads the manufacturer names saved in the local OnlineDataAccessSettings.xml. Any failure,
    ''' such as a missing file, invalid XML or an empty section, returns a fixed two-name list
    ''' instead of throwing.
    ''' </summary>
    Function FetchManufacturersFromXml() As String()
        Dim utility As New HyDrawCAD2021_Utility.CUtility
        Dim SettingsPath As String = "" 'Holds Subscription object serialized settings path
        ' The file name is appended to the utility's LocalSettingsPath with a backslash, so that
        ' path must not already end in one.
        SettingsPath = utility.LocalSettingsPath + "\" + "OnlineDataAccessSettings.xml"

        Dim objManufacturersSet As New ManufacturersSettings

        Try
            Dim xs As System.Xml.Serialization.XmlSerializer = New Xml.Serialization.XmlSerializer(GetType(ManufacturersSettings))
            'Create filestrean to read serialization XML data
            Dim fs As New System.IO.StreamReader(SettingsPath)
            ' Deserialises into ManufacturersSettings; the XML must match that type's
            ' serialisation shape, or the catch below supplies the fallback.
            objManufacturersSet = CType(xs.Deserialize(fs), ManufacturersSettings)
            fs.Close()
            ' The array is sized from the deserialised list, so N entries in the file produce N
            ' strings, each taken from that entry's Name.
            Dim Manufa As String() = New String(objManufacturersSet.Manufacturers.ManufacturerNames.Length - 1) {}
            For i As Integer = 0 To objManufacturersSet.Manufacturers.ManufacturerNames.Length - 1
                Manufa(i) = objManufacturersSet.Manufacturers.ManufacturerNames(i).Name.ToString()
            Next
            Return Manufa
        Catch ex As Exception

            ' Fallback used for every exception raised inside the Try, including one from a
            ' missing Manufacturers section.
            Dim Manufa As String() = {"Parker", "Sun Hydraulics"}
            Return Manufa
        End Try
    End Function
    ''' <summary>
    ''' Thin wrapper around ValidateSerialNo that reorders the ByRef outputs (SubscriptionExpired
    ''' moves to the end) and returns the same Boolean. ExceptionOccured and the dates reach the
    ''' caller through the forwarded ByRef parameters.
    ''' </summary>
    Function ValidateVESTOnlineDataUser(ByVal ProductSerialNo As String, ByRef ExceptionOccured As Boolean, ByRef SubscriptionStartDate As Date, ByRef SubscriptionExpiryDate As Date, ByRef SubscriptionExpired As Boolean) As Boolean


        ' A fresh instance is used instead of Me, so the call runs against that object's own
        ' resource manager.
        Dim HyDrawOnlineData As New HyDrawComponentDataService

        If HyDrawOnlineData.ValidateSerialNo(ProductSerialNo, SubscriptionExpired, ExceptionOccured, SubscriptionStartDate, SubscriptionExpiryDate) Then
            Return True
        Else
            Return False

        End If
    End Function
    'Converts decimalseparator to '.' and no groupseparators, irrespective of culture 
    Public Function ConvertToDoubleFromLocalToEnglish(ByVal StringValue As String) As String
        ' Nothing and blank input both give an empty string, and the input is trimmed before any
        ' test.
        If Not StringValue Is Nothing Then
            StringValue = StringValue.Trim()
            If StringValue = String.Empty Then
                Return String.Empty
            End If

            ' Numeric text is first parsed under the current culture. For example, under a culture
            ' that uses a decimal comma, " 1,5 " is trimmed, parsed to 1.5 and returned as "1.5".
            ' Non-numeric text is returned trimmed but otherwise unchanged.
            If IsNumeric(StringValue) Then
                ' CType from String to Double follows the thread's current culture. This is what
                ' lets a local separator be understood before the value is rewritten.
                Dim doubleValue As Double = CType(StringValue, System.Double)
                Dim retValue As String = String.Empty
                Dim nfi As System.Globalization.NumberFormatInfo = New System.Globalization.NumberFormatInfo
                nfi.NumberDecimalSeparator = "."
                nfi.NumberGroupSeparator = ","
                Try
                    ' Default formatting with this NumberFormatInfo writes '.' as the decimal
                    ' point and inserts no group separators. For example, 1500.25 becomes
                    ' "1500.25".
                    retValue = Convert.ToString(doubleValue, nfi)
                    Return retValue
                Catch ex As Exception
                    Return StringValue
                End Try
            Else
                Return StringValue
            End If
        Else
            Return String.Empty
        End If
    End Function

    'Converts decimalseparator to the 'ThreadCurrent' numberdecimalseparator and no groupseparators
    Public Function ConvertToDoubleFromEnglishToLocal(ByVal StringValue As String) As String
        ' Reverse of ConvertToDoubleFromLocalToEnglish. The input must not be Nothing, because
        ' Trim is called on it directly.
        StringValue = StringValue.Trim()
        If StringValue = String.Empty Then
            ' The Integer 0 is implicitly converted to the String "0", so blank input yields "0"
            ' rather than an empty string.
            Return 0
        End If
        ' IsNumeric tests the text under the current culture, while the parse below reads it with
        ' '.' as the decimal point and ',' as the group separator. Text that passes the first test
        ' but fails the second is returned unchanged.
        If IsNumeric(StringValue) Then
            Dim retVal As String = String.Empty
            Dim nfi As System.Globalization.NumberFormatInfo = New System.Globalization.NumberFormatInfo
            nfi.NumberDecimalSeparator = "."
            nfi.NumberGroupSeparator = ","
            Try
                ' Assigning the Double to a String converts it with the current culture. For
                ' example, "1.5" parses to 1.5 and becomes "1,5" under a decimal-comma culture.
                retVal = Convert.ToDouble(StringValue, nfi)
                Return retVal
            Catch ex As Exception
                Return StringValue
            End Try
        Else
            Return StringValue
        End If
    End Function


    ''' <summary>
    ''' Fetches the model data linked to a symbol in a given library through the usual
    ''' open/call/close pattern. It takes no serial number or data-source flag.
    ''' </summary>
    Function GetModelDataLinkedToSymbol(ByVal SymbolName As String, ByVal LibraryID As Integer) As DataTable
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            _dataTable = client.GetModelDataLinkedToSymbol(SymbolName, LibraryID)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Resolves a component type name to its id for an application. Because the return type is
    ''' Integer, every failure path's Return Nothing actually yields 0.
    ''' </summary>
    Function GetCompTypeIDFromCompType(ByVal compType As String, ByVal AppID As Integer) As Integer
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            ' Return Nothing in an Integer function returns 0, so callers cannot tell a failure
            ' from a genuine id of 0.
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _compTypeID As Integer = 0
            ' The current culture is captured inside the Try, so a failure while reading it is
            ' reported like a service error and also yields 0.
            Dim strCulture As String = oResManager.GetCurrentCulture.ToString
            _compTypeID = client.GetCompTypeIDFromCompType_UNI(compType, AppID, strCulture)
            Return _compTypeID
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fetches the component types that have symbols, sending the serial number, application id,
    ''' data-source flag and the current culture string.
    ''' </summary>
    Function GetComponentTypesWithSymbol(ByVal SerialNo As String, ByVal AppID As Integer, ByVal IsOnlineData As Boolean) As DataTable
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable
            ' A failure while reading the culture is caught and reported like a service error, and
            ' the method returns Nothing.
            Dim strCulture As String = oResManager.GetCurrentCulture.ToString
            _dataTable = client.GetComponentTypesWithSymbol_UNI(SerialNo, AppID, IsOnlineData, strCulture)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fetches the component type groups for an application, filtered by the accessory and
    ''' subsystem flags. IsFirstTime affects only reporting: when it is True, an Open failure still
    ''' returns Nothing but is not passed to ProcessServiceException.
    ''' </summary>
    Function GetCompTypeGroup(ByVal AppID As Integer, ByVal isAccessory As Boolean, ByVal isSubSystem As Boolean, Optional ByVal IsFirstTime As Boolean = False) As DataTable
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ' Failures during the call itself are always reported, whatever IsFirstTime holds;
            ' only connection failures can be silenced.
            If Not IsFirstTime Then
                ProcessServiceException(ex)
            End If
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try

            Dim strCulture As String = oResManager.GetCurrentCulture.ToString
            ' Only the application id and the two flags are sent to the service; the culture
            ' string read above is not passed.
            Return client.GetCompTypeGroup(AppID, isAccessory, isSubSystem)
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fetches the symbols linked to a base model for one manufacturer and library, limited to the
    ''' given component type ids. The CompTypeID array is forwarded as given.
    ''' </summary>
    Function GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(ByVal HyDrawSerialNo As String, ByVal Manfacturer As String, ByVal LibraryID As Integer, ByVal CompTypeID() As Integer, ByVal baseModel As String, ByVal IsUserOnlineData As Boolean) As DataTable
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            Dim _dataTable As DataTable = New DataTable
            ' The manufacturer is a single string here, unlike the search methods, which take an
            ' array of manufacturers.
            _dataTable = client.GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(HyDrawSerialNo, Manfacturer, LibraryID, CompTypeID, baseModel, IsUserOnlineData)
            Return _dataTable
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Fetches a whole table by name from the service; the name goes through without any checking
    ''' in this method.
    ''' </summary>
    Function GetTableData(ByVal TableName As String) As DataTable
        ProxyChecking()
        Dim client As HyDrawDataService.HyDrawDataServiceClient

        'Open conection and ignore exceptions occured
        Try
            client = HyDrawDataServiceClientConfigurator.GetConfiguredClient()
            client.ClientCredentials.UserName.UserName = userName
            client.ClientCredentials.UserName.Password = passWord
            client.Open()
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        End Try

        'Call webservice method from client connection
        Try
            ' Returns straight from inside the Try. The Finally close still runs before control
            ' reaches the caller, and a failure returns Nothing.
            Return client.GetTableData(TableName)
        Catch ex As Exception
            ProcessServiceException(ex)
            Return Nothing
        Finally 'Close conection and ignore exception occured
            If client.State = CommunicationState.Created Or client.State = CommunicationState.Opened Then
                Try
                    client.Close()
                Catch exx As Exception

                End Try
            End If
        End Try
    End Function

End Class
