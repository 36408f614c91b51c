' An AutoCAD command that checks the license, takes the user's selection of symbols, ports,
' connection lines and envelopes, and opens a modal dialog for choosing which of their properties
' to show or hide. ShowHidePropertyDialog drives the flow: it asks
' DisplayPropertyExistinSelectedItems whether any selected item has a display property other than
' the accessory identifier, and only then builds the form from the selected ObjectIds. Both
' functions open their own transaction on the document database and sort each entity into one of
' four kinds: port block reference, component block reference, envelope polyline or connection
' polyline. They then read that object's symbol display properties. The resource manager field
' supplies every message text and the culture used to upper-case component types.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Forms
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_CommonFunction.CCommand
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports System.Security.Permissions
Imports System.Resources
Imports HyDrawSystem

Public Class ShowProproperty


    ''' <summary>
    ''' Selection scopes are numbered from 1, so a zero value of this enum matches none of the named
    ''' members.
    ''' </summary>
    Enum ShapeSelectionOption
        ActivePage = 1
        AllPages = 2
        UserSelection = 3
    End Enum
    ''' <summary>
    ''' The command's message texts come from this one resource manager, and the same instance is
    ''' handed to the form type before the form is built.
    ''' </summary>
    Dim oResManager As New RenneRo.ResManager

    ''' <summary>
    ''' Registered as the AutoCAD command HyDrawShowHideProperties; the license check runs before
    ''' any document is touched, so an unlicensed run returns without selecting anything.
    ''' </summary>
    <CommandMethod("HyDrawShowHideProperties")> _
    Public Sub ShowHidePropertyDialog()
        'Check License
        Dim oLicense As New RenneRen.CLicenseCheck
        Dim strLicenseVal As String = String.Empty
        ' Only the Boolean result decides whether to go on; strLicenseVal is not read afterwards,
        ' and both branches drop the checker reference.
        If Not oLicense.CheckLicenseOnCommandRun(strLicenseVal) Then
            oLicense = Nothing
            Return
        Else
            oLicense = Nothing
        End If

        ' With no active drawing the command ends silently.
        If Not (Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing) Then
            Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim SymbolsObjIDCol As New ObjectIdCollection
            ' A Nothing result ends the command with no message, while an empty collection falls
            ' through to the no-valid-symbol message below.
            SymbolsObjIDCol = SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, True, True, True, True, "")

            If SymbolsObjIDCol Is Nothing Then Exit Sub


            If SymbolsObjIDCol.Count > 0 Then
                ' The dialog opens only if at least one selected item has a displayable property
                ' besides the accessory identifier; otherwise a message is shown and nothing
                ' changes.
                If DisplayPropertyExistinSelectedItems(acDoc, SymbolsObjIDCol) Then
                    ' The resource manager is set on the form type before construction, so the
                    ' constructor can already look up its texts.
                    frmPopulateProperty.SetResourceManager(oResManager)
                    Dim frm As New frmPopulateProperty(SymbolsObjIDCol)

                    ' ShowModalDialog blocks until the form closes, with AutoCAD's main window as
                    ' its owner.
                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)

                    frm = Nothing

                Else
                    MsgBox(oResManager.GetString("ThereIsNoDisplayablePropertiesForTheSelectedItems"), MsgBoxStyle.OkOnly, oResManager.GetString("ShowHideProperties"))
                    Exit Sub
                End If
            Else
                MsgBox(oResManager.GetString("NoValidSymbolSelected"), MsgBoxStyle.OkOnly, oResManager.GetString("ShowHideProperties"))
            End If
        End If


    End Sub
    ''' <summary>
    ''' Returns the InternalName of every display property spec of one entity, in collection order.
    ''' A block reference whose component type upper-cases to PORT is read as a port, and any other
    ''' block reference as a component. A polyline is read as an envelope if IsEnvelope says so,
    ''' otherwise as a connection. Any other entity type gives an empty list.
    ''' </summary>
    Public Function IsPropertyExistinDisplaySetting(ByVal acDoc As Document, ByVal SymbolID As ObjectId) As List(Of String)
        Dim flag As Boolean = False
        ' The entity is opened only for reading, so Commit and Abort differ only in ending the
        ' transaction; Finally disposes it in every case.
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction

        Dim DisplayableProperty As New List(Of String)
        Try
            Dim symbolCollection As HyDrawSystem.DisplayProperties = Nothing
            Dim objDisplayPropertySpec As DisplayPropertySpec

            Dim TempSymbolProp As New SymbolProperty(acDoc)

            ' DirectCast throws if the id is not an Entity; the Catch below turns that into a
            ' return of the names gathered so far.
            Dim symbSymbol As Entity = DirectCast(acTrans.GetObject(SymbolID, OpenMode.ForRead), Entity)


            If TypeOf symbSymbol Is BlockReference Then

                Dim BlockSymbol As BlockReference = TryCast(symbSymbol, BlockReference)
                ' The type is upper-cased with the resource manager's culture and again by
                ' ToUpper, so "Port" and "port" both match.
                Dim SymbolType As String = TempSymbolProp.GetComponentType(BlockSymbol).ToUpper(oResManager.GetEnCurrentCulture)
                If SymbolType.ToUpper = "PORT" Then
                    Dim oPort As New Port
                    With TempSymbolProp
                        .ReadData(BlockSymbol, oPort)
                        symbolCollection = oPort.Symbol.DisplayProperties
                        For countr As Integer = 0 To symbolCollection.Count - 1

                            objDisplayPropertySpec = symbolCollection.Item(countr)

                            DisplayableProperty.Add(objDisplayPropertySpec.InternalName)


                        Next
                    End With

                Else
                    Dim oComponent As New Component
                    With TempSymbolProp
                        .ReadData(BlockSymbol, oComponent)
                        symbolCollection = oComponent.Symbol.DisplayProperties
                        For countr As Integer = 0 To symbolCollection.Count - 1

                            objDisplayPropertySpec = symbolCollection.Item(countr)

                            DisplayableProperty.Add(objDisplayPropertySpec.InternalName)


                        Next
                    End With


                End If

            ElseIf TypeOf symbSymbol Is Polyline Then
                Dim acPoly As Polyline = DirectCast(symbSymbol, Polyline)
                If TempSymbolProp.IsEnvelope(acPoly) Then
                    Dim oEnvelope As New Envelope
                    With TempSymbolProp
                        .ReadData(acPoly, oEnvelope)
                        symbolCollection = oEnvelope.Symbol.DisplayProperties
                        For countr As Integer = 0 To symbolCollection.Count - 1

                            objDisplayPropertySpec = symbolCollection.Item(countr)

                            DisplayableProperty.Add(objDisplayPropertySpec.InternalName)


                        Next
                    End With

                Else
                    ' Connections are read through their own properties reader built for the
                    ' document; the other three kinds share TempSymbolProp.
                    Dim ConProp As New HyDrawCAD_Connections.ConnectionProperties(acDoc)
                    Dim oConnection As New Connection
                    ConProp.ReadData(acPoly, oConnection)
                    symbolCollection = oConnection.Symbol.DisplayProperties
                    For countr As Integer = 0 To symbolCollection.Count - 1

                        objDisplayPropertySpec = symbolCollection.Item(countr)

                        DisplayableProperty.Add(objDisplayPropertySpec.InternalName)


                    Next

                End If
            End If
            acTrans.Commit()
        Catch ex As Exception
            ' The exception is swallowed, so callers cannot tell a failed read from an entity with
            ' no display properties.
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        Return DisplayableProperty
    End Function
    ''' <summary>
    ''' Returns True as soon as any selected item has a spec whose DispalyName differs from the
    ''' accessory identifier; an item with an empty spec collection adds nothing. Example: a
    ''' connection whose only spec is "AccessoryID" leaves flag False, then a component with specs
    ''' "Accessory ID" and "Size" sets it at "Size". This check compares display names, while
    ''' IsPropertyExistinDisplaySetting returns internal names.
    ''' </summary>
    Private Function DisplayPropertyExistinSelectedItems(ByVal acDoc As Document, ByVal SymbolsObjIDCol As ObjectIdCollection) As Boolean

        Dim flag As Boolean = False
        Dim I As Integer = 0
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Try
            Dim symbolCollection As HyDrawSystem.DisplayProperties = Nothing
            Dim objDisplayPropertySpec As DisplayPropertySpec

            Dim TempSymbolProp As New SymbolProperty(acDoc)


            For Each objSymId As ObjectId In SymbolsObjIDCol
                ' The inner Exit For leaves only the spec loop, so this check at the top of each
                ' pass is what stops the outer loop once a property is found.
                If flag = True Then
                    Exit For
                End If
                Dim symbSymbol As Entity = DirectCast(acTrans.GetObject(objSymId, OpenMode.ForRead), Entity)

                If TypeOf symbSymbol Is BlockReference Then

                    Dim BlockSymbol As BlockReference = TryCast(symbSymbol, BlockReference)
                    Dim SymbolType As String = TempSymbolProp.GetComponentType(BlockSymbol).ToUpper(oResManager.GetEnCurrentCulture)
                    If SymbolType.ToUpper = "PORT" Then
                        Dim oPort As New Port
                        With TempSymbolProp
                            .ReadData(BlockSymbol, oPort)

                            symbolCollection = oPort.Symbol.DisplayProperties
                            For countr As Integer = 0 To symbolCollection.Count - 1

                                objDisplayPropertySpec = symbolCollection.Item(countr)
                                If objDisplayPropertySpec.DispalyName <> "AccessoryID" Then
                                    flag = True
                                    Exit For
                                End If
                            Next
                        End With

                    Else
                        Dim oComponent As New Component
                        With TempSymbolProp
                            .ReadData(BlockSymbol, oComponent)

                            symbolCollection = oComponent.Symbol.DisplayProperties
                            For countr As Integer = 0 To symbolCollection.Count - 1

                                objDisplayPropertySpec = symbolCollection.Item(countr)
                                ' Component specs are compared against "Accessory ID" with a
                                ' space, while ports, envelopes and connections use "AccessoryID";
                                ' a component whose only spec is named "AccessoryID" therefore
                                ' still sets flag.
                                If objDisplayPropertySpec.DispalyName <> "Accessory ID" Then
                                    flag = True
                                    Exit For
                                End If
                            Next
                        End With
                    End If

                ElseIf TypeOf symbSymbol Is Polyline Then
                    Dim acPoly As Polyline = DirectCast(symbSymbol, Polyline)
                    ' IsEnvelope decides between the two polyline readers; a polyline it rejects
                    ' is read as a connection whatever its actual use.
                    If TempSymbolProp.IsEnvelope(acPoly) Then
                        Dim oEnvelope As New Envelope
                        With TempSymbolProp
                            .ReadData(acPoly, oEnvelope)

                            symbolCollection = oEnvelope.Symbol.DisplayProperties
                            For countr As Integer = 0 To symbolCollection.Count - 1

                                objDisplayPropertySpec = symbolCollection.Item(countr)
                                If objDisplayPropertySpec.DispalyName <> "AccessoryID" Then
                                    flag = True
                                    Exit For
                                End If
                            Next
                        End With

                    Else
                        Dim ConProp As New HyDrawCAD_Connections.ConnectionProperties(acDoc)
                        Dim oConnection As New Connection
                        ConProp.ReadData(acPoly, oConnection)

                        symbolCollection = oConnection.Symbol.DisplayProperties
                        For countr As Integer = 0 To symbolCollection.Count - 1

                            objDisplayPropertySpec = symbolCollection.Item(countr)
                            If objDisplayPropertySpec.DispalyName <> "AccessoryID" Then
                                flag = True
                                Exit For
                            End If
                        Next
                    End If
                End If

            Next
            acTrans.Commit()
        Catch ex As Exception
            ' Any failure ends the scan and returns flag as it stood, so an error after a hit
            ' still reports True and an error before one reports False.
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        Return flag
    End Function

End Class
