' Gives the application one access point to symbol library data, meaning the menu tree of nodes
' and the symbol drawings placed in it. The constructor picks a backend from
' MDataInterface.UseWCFService(): either a 32-bit WCF data service client opened against the
' library path, or an in-process LibrariesData object. In service mode, each forwarded call first
' passes through returnClientHyDraw32BitDataService, which reuses the open channel or rebuilds a
' broken one. Errors are shown in message boxes and turned into False, Nothing or zero rather than
' rethrown. Dispose closes the library connection and then closes or aborts the channel.
Imports RenneRo

Public Class SymbolLibraryData
    Implements IDisposable
    ''' <summary>
    ''' This is the in-process backend, and the constructor creates it only when the service is not
    ''' used. In service mode it stays Nothing.
    ''' </summary>
    Dim oLibraryData As HyDrawDataManagerForApp.LibrariesData
    Const msgCaption As String = "HyDraw Data Manager"
    ''' <summary>
    ''' This is the service backend. It is assigned only in service mode and is replaced whenever
    ''' returnClientHyDraw32BitDataService finds it unusable.
    ''' </summary>
    Private clientHyDraw32BitDataService As HyDrawCAD_DataInterface.HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
    ''' <summary>
    ''' Kept so that a rebuilt or newly opened channel can reopen the same library through
    ''' OpenConnection_LibrariesData.
    ''' </summary>
    Private providedLibraryPath As String
    ''' <summary>
    ''' Supplies the localized message texts, by key, for the error boxes.
    ''' </summary>
    Dim oResManager As New ResManager

    '***************************************************************************************************
    Public Sub New(ByVal libraryDataPath As String)

        ' The utility object is needed here only for its DataPath, which both backends receive as
        ' their second argument.
        Dim utility As New HyDrawCAD2021_Utility.CUtility
        ' The backend is fixed here, but every later method tests UseWCFService() again on each
        ' call, so they rely on it giving the same answer for the life of the object.
        If MDataInterface.UseWCFService() Then
            clientHyDraw32BitDataService = HyDrawCAD_DataInterface.HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()

            ' Failures are reported and swallowed, so construction still succeeds. The channel may
            ' be left unopened or faulted, and returnClientHyDraw32BitDataService reopens or
            ' rebuilds it on the first call.
            Try
                clientHyDraw32BitDataService.Open()
                clientHyDraw32BitDataService.OpenConnection_LibrariesData(libraryDataPath, utility.DataPath.ToString())

            Catch ex As Exception
                ' The type-name match picks out the two cases where the service endpoint cannot be
                ' reached or answers with an unexpected protocol. These get the
                ' restart-the-service message, and any other exception shows its raw text.
                If ex.GetType().Name = "ProtocolException" Or ex.GetType().Name = "EndpointNotFoundException" Then
                    MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), , msgCaption)
                Else
                    MsgBox(oResManager.GetString("Error") & ex.Message)
                End If
            End Try
        Else


            oLibraryData = New HyDrawDataManagerForApp.LibrariesData(libraryDataPath, utility.DataPath.ToString(), utility)
        End If

        ' Stored in both modes, though only the service path reads it again.
        providedLibraryPath = libraryDataPath
        utility = Nothing
    End Sub

    ''' <summary>
    ''' SuppressFinalize tells the runtime not to run a finalizer for this object once it has been
    ''' disposed here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private disposedValue As Boolean = 0 ' 0 mean false ,1 mean true, to detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' After the first call disposedValue is set, so repeated Dispose calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If MDataInterface.UseWCFService() Then
                    If (clientHyDraw32BitDataService IsNot Nothing) Then

                        ' CloseConnection_LibrariesData lets the service release the library it
                        ' opened for this client. Any failure is ignored so that the channel
                        ' itself is still closed or aborted in the Finally block.
                        Try
                            clientHyDraw32BitDataService.CloseConnection_LibrariesData()
                        Catch ex As Exception
                        Finally
                            ' Close only from Created or Opened. In the Faulted, Closing or Closed
                            ' states the channel is aborted.
                            If (clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Created) Or (clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Opened) Then
                                clientHyDraw32BitDataService.Close()
                            Else
                                clientHyDraw32BitDataService.Abort()
                            End If
                        End Try
                    End If
                Else
                    oLibraryData.Dispose()
                End If
                ' Both references are dropped in either mode, so a disposed instance holds no
                ' channel or data object.
                clientHyDraw32BitDataService = Nothing
                oLibraryData = Nothing
            Else
                ' When disposing is False, only the local data object is released.
                oLibraryData.Dispose()
                oLibraryData = Nothing
            End If
        End If
        ' Set after either branch, so the object counts as disposed whether or not disposing was
        ' True.
        Me.disposedValue = 1
    End Sub

    ''' <summary>
    ''' Returns a usable channel for each service call. Example: a channel that faulted during an
    ''' earlier call is in the Faulted state, so it is aborted. A fresh client is then built by
    ''' GetConfiguredClient32BitService, opened, and pointed at providedLibraryPath again, and that
    ''' new client is returned.
    ''' </summary>
    Function returnClientHyDraw32BitDataService() As HyDrawCAD_DataInterface.HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
        Try
            If clientHyDraw32BitDataService IsNot Nothing Then
                ' An opened channel is reused as it is, without reopening the library connection.
                If clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Opened Then
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Created Then
                    ' A Created channel has never been opened, so both the channel and its library
                    ' connection are opened before it is returned.
                    clientHyDraw32BitDataService.Open()
                    Dim utility As New HyDrawCAD2021_Utility.CUtility
                    clientHyDraw32BitDataService.OpenConnection_LibrariesData(providedLibraryPath, utility.DataPath.ToString())
                    utility = Nothing
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Faulted Then
                    ' Faulted and Closed channels cannot be reused. After aborting or dropping
                    ' them, control falls through to building a new client, as it also does for
                    ' states such as Opening or Closing.
                    clientHyDraw32BitDataService.Abort()
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Closed Then
                    clientHyDraw32BitDataService = Nothing
                End If

            End If

        Catch ex As Exception
            ' An exception in the branches above, for example while opening a Created channel, is
            ' shown and then handled like an unusable channel by falling through to the rebuild.
            MsgBox(oResManager.GetString("Error") & ex.Message)
        End Try
        ' The old channel is aborted and its reference dropped. Only the Opened and Created branches
        ' return early, so every other path ends here.
        If clientHyDraw32BitDataService IsNot Nothing Then
            clientHyDraw32BitDataService.Abort()
        End If
        clientHyDraw32BitDataService = Nothing
        ' The fresh client from the configurator replaces the old one for this call and every
        ' later call.
        clientHyDraw32BitDataService = HyDrawCAD_DataInterface.HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()

        Try
            ' If this open fails, the error is shown and the unopened client is still returned, so
            ' the caller's own Try reports the failure of the actual request.
            clientHyDraw32BitDataService.Open()
            Dim utility As New HyDrawCAD2021_Utility.CUtility
            clientHyDraw32BitDataService.OpenConnection_LibrariesData(providedLibraryPath, utility.DataPath.ToString())
            utility = Nothing
        Catch ex As Exception
            If ex.GetType().Name = "ProtocolException" Or ex.GetType().Name = "EndpointNotFoundException" Then
                MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), , msgCaption)
            Else
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End If
        End Try
        Return clientHyDraw32BitDataService
    End Function

    ''' <summary>
    ''' Each forwarding method down to AddMenuItem follows one shape. In service mode the call goes
    ''' through returnClientHyDraw32BitDataService, and any exception becomes a message box plus a
    ''' neutral result. Otherwise the call goes straight to the local object.
    ''' </summary>
    Public Function EditMenuItem(ByVal NodeID As Integer, ByVal NodeName As String) As Boolean
        If MDataInterface.UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().EditMenuItem(NodeID, NodeName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oLibraryData.EditMenuItem(NodeID, NodeName)
        End If
    End Function

    ''' <summary>
    ''' IsSubSystem reaches only the local backend. The service call takes the symbol name alone, so
    ''' the flag has no effect in service mode.
    ''' </summary>
    Function UpdateDateModified(ByVal SymbolName As String, Optional ByVal IsSubSystem As Boolean = False) As Boolean
        If MDataInterface.UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().UpdateDateModified(SymbolName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oLibraryData.UpdateDateModified(SymbolName, IsSubSystem)
        End If
    End Function

    Public Function GetMenuData() As DataTable
        If MDataInterface.UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetMenuData()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                ' On a service error the caller receives Nothing instead of a DataTable and must
                ' check for it before reading rows.
                Return Nothing
            End Try
        Else
            Return oLibraryData.GetMenuData()
        End If
    End Function

    Public Function GetPageData(ByVal NodeID As Integer) As DataTable
        If MDataInterface.UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetPageData(NodeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLibraryData.GetPageData(NodeID)
        End If
    End Function

    Public Function GetSymbolDetailsByDrawingName(ByVal oDrawingName As String) As DataTable
        If MDataInterface.UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetSymbolDetailsByDrawingName(oDrawingName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLibraryData.GetSymbolDetailsByDrawingName(oDrawingName)
        End If
    End Function

    '*************************************************************************
    Public Function AddNewSymbolData(ByVal DrawingName As String, ByVal NodeID As Integer, ByVal path As String, ByVal compType As String, ByVal symbolType As String, ByVal IsStackable As Boolean) As Boolean
        If MDataInterface.UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().AddNewSymbolData(DrawingName, NodeID, path, compType, symbolType, IsStackable)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try

        Else
            Return oLibraryData.AddNewSymbolData(DrawingName, NodeID, path, compType, symbolType, IsStackable)
        End If

    End Function

    '*************************************************************************
    Public Function IsMenuItemExist(ByVal ParentNodeID As Integer, ByVal NodeID As Integer, ByVal NodeName As String) As Boolean
        If MDataInterface.UseWCFService() Then
            Try
                ' The service exposes this overload under the name IsMenuItemExist_withNodeID. A
                ' False result can mean either that no matching item exists or that the call
                ' failed.
                Return returnClientHyDraw32BitDataService().IsMenuItemExist_withNodeID(ParentNodeID, NodeID, NodeName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oLibraryData.IsMenuItemExist(ParentNodeID, NodeID, NodeName)
        End If
    End Function

    '*************************************************************************
    Public Function IsMenuItemExist(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Boolean
        If MDataInterface.UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().IsMenuItemExist(ParentNodeID, NodeName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oLibraryData.IsMenuItemExist(ParentNodeID, NodeName)
        End If

    End Function

    '*************************************************************************
    Public Sub DeleteFolderAndSymbol(ByVal FolderID As Integer, ByVal SymbolLibraryPath As String)
        If MDataInterface.UseWCFService() Then
            Try
                ' Errors are only displayed, and the caller gets no signal that the delete did not
                ' happen.
                returnClientHyDraw32BitDataService().DeleteFolderAndSymbol(FolderID, SymbolLibraryPath)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try

        Else
            oLibraryData.DeleteFolderAndSymbol(FolderID, SymbolLibraryPath)
        End If
    End Sub

    '*************************************************************************
    Public Sub DeleteFolderAndSymbol(ByVal FolderID As Integer, ByVal SymbolLibraryPath As String, ByVal SymbolLibrary As String)
        If MDataInterface.UseWCFService() Then
            Try
                ' The service call has no parameter for SymbolLibrary, so in service mode this
                ' overload behaves exactly like the two-argument one.
                returnClientHyDraw32BitDataService().DeleteFolderAndSymbol(FolderID, SymbolLibraryPath)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try

        Else
            oLibraryData.DeleteFolderAndSymbol(FolderID, SymbolLibraryPath, SymbolLibrary)
        End If
    End Sub

    '*************************************************************************
    Public Function DeleteSymbolDrawingName(ByVal strDrawingName As String) As Boolean
        If MDataInterface.UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().DeleteSymbolDrawingName(strDrawingName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oLibraryData.DeleteSymbolDrawingName(strDrawingName)
        End If
    End Function

    '*************************************************************************
    Public Function GetMenuItemID(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Integer
        If MDataInterface.UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetMenuItemID(ParentNodeID, NodeName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                ' Nothing in an Integer function yields 0, so a failed service call returns the
                ' same value as an item whose ID is 0.
                Return Nothing
            End Try
        Else
            Return oLibraryData.GetMenuItemID(ParentNodeID, NodeName)
        End If
    End Function

    '*************************************************************************
    Public Function AddMenuItem(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Boolean
        If MDataInterface.UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().AddMenuItem(ParentNodeID, NodeName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                ' Nothing converts to False for this Boolean result, matching the other failure
                ' paths.
                Return Nothing
            End Try
        Else
            Return oLibraryData.AddMenuItem(ParentNodeID, NodeName)
        End If
    End Function

    '*************************************************************************
    Public Function SearchSymbols(ByVal ComponentTypeID() As Integer) As DataTable
        ' From here to the end, the methods have no service branch and call the local object
        ' directly. The constructor creates that object only when UseWCFService() is False, so
        ' these methods assume in-process mode.
        Return oLibraryData.SearchSymbols(ComponentTypeID)
    End Function

    '*************************************************************************
    Public Function GetManuDataWithComponentType(ByVal ComponentTypeID() As Integer) As DataTable
        ' Forwards to the backend's GetCompleteManuDataWithComponentType, whose name differs from
        ' this public one.
        Return oLibraryData.GetCompleteManuDataWithComponentType(ComponentTypeID)
    End Function

    '*************************************************************************
    Public Function GetDwgNameandPathbyCompID(ByVal ComponentTypeIDs As Collection) As DataTable
        ' The two GetDwgNameandPathbyCompID overloads pass either a Collection of IDs or a single
        ' Integer ID to the matching backend overload.
        Return oLibraryData.GetDwgNameAndPathbyCompID(ComponentTypeIDs)
    End Function

    ' ****************************************************************************

    Public Function GetDwgNameandPathbyCompID(ByVal ComponentTypeID As Integer) As DataTable
        Return oLibraryData.GetDwgNameAndPathbyCompID(ComponentTypeID)
    End Function

    '*************************************************************************
    Public Function GetComponentTypeIDsUsed() As DataTable
        Return oLibraryData.GetComponentTypeIDsUsed()
    End Function

    ' ****************************************************************************
    Public Function GetComponentTypeIDFromNode(ByVal NodeID As Integer) As DataTable
        Return oLibraryData.GetComponentTypeIDFromNode(NodeID)
    End Function

    '*************************************************************************
    Public Function UpdateDisplayOrder(ByVal DrawingOrder As Integer, ByVal oDrawingName As String) As Integer
        Return oLibraryData.UpdateDisplayOrder(DrawingOrder, oDrawingName)
    End Function

    '*************************************************************************
    Public Function UpdateSymbolFolder(ByVal SymbolName As String, ByVal Node As String) As Boolean
        Return oLibraryData.UpdateSymbolFolder(SymbolName, Node)
    End Function

    '*************************************************************************

    Public Sub ChangeParentFolder(ByVal NewParentID As String, ByVal NodeID As String)
        ' Node IDs arrive here as strings, unlike the Integer node IDs taken by most other
        ' methods, and are passed on unchanged.
        oLibraryData.ChangeParentFolder(NewParentID, NodeID)

    End Sub

    '*************************************************************************
    Public Sub ChangeNodeOrder(ByVal FirstNodeID As Integer, ByVal SecondNodeID As Integer)
        ' No result is returned, so the caller cannot tell from this call whether the order
        ' changed.
        oLibraryData.ChangeNodeOrder(FirstNodeID, SecondNodeID)
    End Sub

    '*************************************************************************
    Public Function GetSymbolNodeID(ByVal oDrawingName As String) As Integer
        Return oLibraryData.GetSymbolNodeID(oDrawingName)
    End Function

    Public Function UpdateSymbolPropery(ByVal SymbolName As String, ByVal ComponentType As String, ByVal Application As String, ByVal IsStackable As Boolean) As Boolean
        ' Unlike AddNewSymbolData, which uses the service when it is enabled, property updates
        ' reach only the local backend.
        Return oLibraryData.UpdateSymbolPropery(SymbolName, ComponentType, Application, IsStackable)
    End Function

End Class
