' Assigns new item IDs to drawing symbols, flags part-list table rows whose keyed objects have
' been erased, and reacts to AutoCAD command start and cancel events. GetNewItemID reads the
' drawing Settings and the symbol's stored Envelope or Component data, then asks ItemIDUtility for
' the next ID. Both UpdatePartListTableForErased overloads find every table carrying the
' parts-list XData, match each row's semicolon-separated key list against erased objects, mark the
' row and recolour its cells. The command handlers share the NewSymbols, SymbolsToProcessForItemID
' and ModifiedObjects collections and the IsCommandActive flag with the rest of the class. Option
' Strict Off lets the late-bound conversions below, such as Entity to Table and custom data to
' Integer, compile.
Option Strict Off
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime

Imports HyDrawSystem

Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections

Imports RenneRo

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput.Editor

Partial Public Class HyDrawObjectsManager
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

    'Selection Checks

    Public Shared Function GetNewItemID(ByVal SymbolID As ObjectId, ByVal UpdateEquivalentCompItemID As Boolean, Optional ByVal RepalcedItemID As String = "", Optional ByVal ReplacedSymbolHandle As String = "") As String
        ' A null id returns an empty string before any settings are read or any transaction is
        ' started.
        If SymbolID.IsNull Then Return String.Empty

        ' Settings are read once here and passed down, so naming style, grouping and hose rules
        ' all come from the same snapshot.
        Dim Setting As Settings = CUtility.ReadData(ActiveDWGDocument)
        Dim ISOPrefix As String = String.Empty
        ' ISOPrefix stays empty unless the ISO naming style is active. Component-code grouping may
        ' overwrite it further down.
        If Setting.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
            ISOPrefix = CUtility.GetISOPrefix(ActiveDWGDocument)
        End If
        Dim SProp As New SymbolProperty(ActiveDWGDocument)
        Dim OldItemIDObj As New ItemIDObjectDetails()       'AC1023

        Dim ItemID As String = String.Empty
        ' All reads happen in one transaction. It is committed even though nothing is opened for
        ' write, and on any exception it is aborted and the ItemID assigned so far is returned,
        ' which is empty if the failure came before an assignment.
        Dim SymTR As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction()
        Try
            Dim ent As Entity = SymTR.GetObject(SymbolID, OpenMode.ForRead)
            Dim oItemIDUtility As New ItemIDUtility(ActiveDWGDocument, ActiveHydrawSystem)
            ' A valid symbol takes one of two paths depending on IsNoneComponentSymbol. A symbol
            ' that is not valid can still get an ID when it is an envelope.
            If SProp.IsValidSymbol(ent) Then
                Dim CompType As String = SProp.GetComponentType(ent)
                ' On this path only envelopes receive an ID, and any other symbol leaves ItemID
                ' empty.
                If SProp.IsNoneComponentSymbol(ent) = False Then
                    If SProp.IsEnvelope(ent) Then
                        Dim Envelope1 As New Envelope
                        SProp.ReadData(ent, Envelope1)
                        ' With GroupByComponentCode on, the envelope's ComponentCode replaces the
                        ' ISO prefix, so IDs are numbered within each component code instead of
                        ' per drawing prefix.
                        If Setting.GroupByComponentCode Then ISOPrefix = Envelope1.InternalProperties("ComponentCode").Value
                        ' The second argument tells ItemIDUtility whether the data is an envelope
                        ' (True) or a component (False).
                        ItemID = oItemIDUtility.GetNewItemIDForComponent(Envelope1, True, UpdateEquivalentCompItemID, ISOPrefix, Setting, SymbolID)
                    End If
                Else
                    ' Symbols flagged by IsNoneComponentSymbol are read as a Component and
                    ' numbered like one.
                    Dim Component1 As New Component
                    SProp.ReadData(ent, Component1)
                    ' Hose components get no ID, and the function returns empty, unless the
                    ' HoseItemIDSameAsComponent setting is on. Because And does not short-circuit,
                    ' IsHoseTypeComponent is evaluated in every case.
                    If CommonFunctions.IsHoseTypeComponent(Component1) And Not Setting.HoseItemIDSameAsComponent Then
                        'Hose itemIDs are ignored at presnet.
                    Else
                        If Setting.GroupByComponentCode Then ISOPrefix = Component1.InternalProperties("ComponentCode").Value
                        ItemID = oItemIDUtility.GetNewItemIDForComponent(Component1, False, UpdateEquivalentCompItemID, ISOPrefix, Setting, SymbolID)
                    End If
                End If
            Else
                If SProp.IsEnvelope(ent) Then
                    Dim Envelope As New Envelope
                    SProp.ReadData(ent, Envelope)
                    If Setting.GroupByComponentCode Then ISOPrefix = Envelope.InternalProperties("ComponentCode").Value
                    ItemID = oItemIDUtility.GetNewItemIDForComponent(Envelope, True, UpdateEquivalentCompItemID, ISOPrefix, Setting, SymbolID)
                End If
            End If
            SymTR.Commit()
        Catch ex As System.Exception
            SymTR.Abort()
        Finally
            SymTR.Dispose()
        End Try

        SProp = Nothing

        Return ItemID
    End Function

    ''' <summary>
    ''' Scans every parts-list table in the active drawing and checks each row's keys against the
    ''' database, so that rows pointing at erased objects are flagged and recoloured.
    ''' </summary>
    Public Shared Sub UpdatePartListTableForErased()
        Dim DWGDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim Sele(0) As TypedValue
        ' The filter matches any entity carrying XData under the VESTHyDrawPartsList application
        ' name. The type test below then keeps only the Table entities.
        Sele.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList"), 0)
        Dim SelectionFilter As SelectionFilter = New SelectionFilter(Sele)
        Dim psRet As PromptSelectionResult = DWGDoc.Editor.SelectAll(SelectionFilter)
        Dim SS As SelectionSet = psRet.Value
        ' If SelectAll finds nothing or fails, the status is not OK and the method returns without
        ' starting a transaction.
        If psRet.Status = PromptStatus.OK Then
            SS = psRet.Value
            If Not SS Is Nothing Then
                Dim SymTrans As Transaction = DWGDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim IDsArray() As ObjectId = SS.GetObjectIds
                    For Each oID As ObjectId In IDsArray
                        Dim Ent As Entity = SymTrans.GetObject(oID, OpenMode.ForRead)
                        ' Other entities that carry the same XData are skipped.
                        If TypeOf Ent Is Table Then
                            Dim tbl As Table = Ent
                            For Row As Integer = 0 To tbl.Rows.Count - 1
                                Dim ValueExists As Boolean = True
                                Dim KeyList As String
                                ' A row without "Handle" custom data, such as a header or title
                                ' row, makes GetCustomData throw. That row is then skipped instead
                                ' of ending the scan.
                                Try
                                    KeyList = CType(tbl.Rows(Row).GetCustomData("Handle"), String)
                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                    ValueExists = False
                                End Try
                                If ValueExists Then
                                    Dim DeletionCount As Integer = 0
                                    ' The Handle value lists one key per part instance, joined by
                                    ' ";". For example, "KEY123_ABC;KEY456_DEF" yields two keys.
                                    For Each KeyValue As String In KeyList.Split(";")
                                        Dim KeyParts() As String = KeyValue.Split("_")
                                        ' Only the text before the first "_" is used. Once it is
                                        ' upper-cased and "KEY" is removed, "KEY123_ABC" becomes
                                        ' "123".
                                        Dim strkey As String = KeyParts(0).ToUpperInvariant.Replace("KEY", "")
                                        Try
                                            ' The stripped key goes through CType to Long to build
                                            ' the Handle. If the conversion or the lookup throws,
                                            ' the empty Catch swallows it and that key does not
                                            ' count as deleted.
                                            Dim TableObjectID As ObjectId = DWGDoc.Database.GetObjectId(False, New Handle(CType(strkey, Long)), 0)
                                            ' IsErased is true for objects that still exist in the
                                            ' database but have been erased, which is why such
                                            ' keys can still be resolved after deletion.
                                            If TableObjectID.IsErased Then
                                                DeletionCount = DeletionCount + 1
                                            End If
                                        Catch
                                        End Try
                                    Next
                                    ' A row is changed only when at least one of its keys is
                                    ' erased. The table is opened for write only at that point, so
                                    ' a table with no erased rows stays read-only.
                                    If DeletionCount > 0 Then
                                        tbl.UpgradeOpen()
                                        ' The IsErased row flag is written whether one key or all
                                        ' keys are erased.
                                        tbl.Rows(Row).SetCustomData("IsErased", "True")
                                        ' When every key is erased, all cells are recoloured. When
                                        ' only some are, only the quantity cell is. With
                                        ' "KEY123_ABC;KEY456_DEF" and only 123 erased, the count
                                        ' is 1 of 2, so only the Qty cell changes.
                                        If DeletionCount = KeyList.Split(";").Length Then           'Mark Complete Rows
                                            'Loop Through all Cells & Mark it as False. Each time we find a True
                                            'set it to false & then set the original to True
                                            For cell As Integer = 0 To tbl.Columns.Count - 1
                                                ' Cells with no value are left untouched.
                                                If tbl.Cells(Row, cell).Value Is Nothing = False Then
                                                    Dim oContents As CellContent = tbl.Cells(Row, cell).Contents(0)
                                                    Try
                                                        ' Only cells that carry "CellColor" custom data are
                                                        ' recoloured. For other cells GetCustomData returns
                                                        ' Nothing or throws, and the inner Catch leaves the
                                                        ' cell as it is.
                                                        If tbl.Cells(Row, cell).GetCustomData("CellColor") Is Nothing = False Then
                                                            Dim CellColor As Integer = tbl.Cells(Row, cell).GetCustomData("CellColor")
                                                            ' The current colour index is saved into CellColor
                                                            ' only when it differs both from the saved value and
                                                            ' from cell (0,0)'s colour. This keeps the saved
                                                            ' value from being overwritten by the highlight
                                                            ' colour on a later pass.
                                                            If oContents.ContentColor.ColorIndex <> CellColor And tbl.Cells(0, 0).Contents(0).ContentColor.ColorIndex <> CellColor Then
                                                                tbl.Cells(Row, cell).SetCustomData("CellColor", oContents.ContentColor.ColorIndex)
                                                            End If

                                                            ' The highlight colour is picked to contrast with
                                                            ' cell (0,0). If that cell is red, erased cells turn
                                                            ' white, and otherwise they turn red.
                                                            If tbl.Cells(0, 0).Contents(0).ContentColor = Colors.Color.FromColor(System.Drawing.Color.Red) Then
                                                                oContents.ContentColor = Colors.Color.FromColor(System.Drawing.Color.White)
                                                            Else
                                                                oContents.ContentColor = Colors.Color.FromColor(System.Drawing.Color.Red)
                                                            End If
                                                        End If
                                                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                    End Try
                                                End If
                                            Next
                                        Else 'Mark only the Qty is Deleted
                                            ' In the partial case the method looks for the first
                                            ' column whose "ColumnName" custom data is QTY or
                                            ' QUANTITY, in any letter case. Columns without that
                                            ' custom data throw and are skipped.
                                            For i As Integer = 0 To tbl.Columns.Count - 1
                                                Dim ValueExists1 As Boolean = True
                                                Dim ColumnName As String                  'AC1016
                                                Try                                       'AC1016
                                                    ColumnName = CType(tbl.Columns(i).GetCustomData("ColumnName"), String)
                                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                    ValueExists1 = False
                                                End Try
                                                If ValueExists1 Then
                                                    If ColumnName.ToUpperInvariant = "QTY" Or ColumnName.ToUpperInvariant = "QUANTITY" Then
                                                        Dim oContents As CellContent = tbl.Cells(Row, i).Contents(0)
                                                        Try
                                                            If tbl.Cells(Row, i).GetCustomData("CellColor") Is Nothing = False Then
                                                                Dim CellColor As Integer = tbl.Cells(Row, i).GetCustomData("CellColor")
                                                                If oContents.ContentColor.ColorIndex <> CellColor And tbl.Cells(0, 0).Contents(0).ContentColor.ColorIndex <> CellColor Then
                                                                    tbl.Cells(Row, i).SetCustomData("CellColor", oContents.ContentColor.ColorIndex)
                                                                End If

                                                                If tbl.Cells(0, 0).Contents(0).ContentColor = Colors.Color.FromColor(System.Drawing.Color.Red) Then
                                                                    oContents.ContentColor = Colors.Color.FromColor(System.Drawing.Color.White)
                                                                Else
                                                                    oContents.ContentColor = Colors.Color.FromColor(System.Drawing.Color.Red)
                                                                End If
                                                            End If
                                                            ' The loop ends after the first quantity column is
                                                            ' handled. If the inner Try caught an exception,
                                                            ' Exit For is never reached and later columns are
                                                            ' still checked.
                                                            Exit For                                'Dont check for columns
                                                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                        End Try
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' One commit covers every table and row. An exception outside the inner Try
                    ' blocks aborts the transaction, and then no row flags or colours from this
                    ' call are kept.
                    SymTrans.Commit()
                Catch ex As System.Exception
                    SymTrans.Abort()
                Finally
                    SymTrans.Dispose()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as the parameterless overload, but a row key counts as deleted when it
    ''' equals a key built from oHandle and AccNameID. The database is not consulted for erased
    ''' state.
    ''' </summary>
    Public Shared Sub UpdatePartListTableForErased(ByVal oHandle As String, ByVal AccNameID As String)
        Dim DWGDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim Sele(0) As TypedValue
        Sele.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList"), 0)
        Dim SelectionFilter As SelectionFilter = New SelectionFilter(Sele)
        Dim psRet As PromptSelectionResult = DWGDoc.Editor.SelectAll(SelectionFilter)
        Dim SS As SelectionSet = psRet.Value
        If psRet.Status = PromptStatus.OK Then
            SS = psRet.Value
            If Not SS Is Nothing Then
                Dim SymTrans As Transaction = DWGDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim IDsArray() As ObjectId = SS.GetObjectIds
                    For Each oID As ObjectId In IDsArray
                        Dim Ent As Entity = SymTrans.GetObject(oID, OpenMode.ForRead)
                        If TypeOf Ent Is Table Then
                            Dim tbl As Table = Ent
                            For Row As Integer = 0 To tbl.Rows.Count - 1
                                Dim ValueExists As Boolean = True
                                Dim KeyList As String
                                Try
                                    KeyList = CType(tbl.Rows(Row).GetCustomData("Handle"), String)
                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                    ValueExists = False
                                End Try
                                If ValueExists Then
                                    Dim DeletionCount As Integer = 0
                                    ' The whole key is compared, including its "_" suffix, because
                                    ' the caller's AccNameID picks out one entry.
                                    For Each Key As String In KeyList.Split(";")
                                        ' A Nothing oHandle matches system-level entries of the
                                        ' form "KEY_SYS" followed by AccNameID. For example,
                                        ' AccNameID "Pump" matches "KEY_SYSPUMP".
                                        If oHandle Is Nothing Then
                                            If Key.ToUpperInvariant = "KEY_SYS" & AccNameID.ToUpperInvariant Then
                                                DeletionCount = DeletionCount + 1
                                            End If
                                        Else
                                            ' Only the key and AccNameID are upper-cased, so
                                            ' oHandle must already be upper case to match. With
                                            ' oHandle "2F" and AccNameID "Pump", the key
                                            ' "KEY2F_PUMP" matches.
                                            If Key.ToUpperInvariant = "KEY" & oHandle & "_" & AccNameID.ToUpperInvariant Then
                                                DeletionCount = DeletionCount + 1
                                            End If
                                        End If
                                    Next
                                    If DeletionCount > 0 Then
                                        tbl.UpgradeOpen()
                                        tbl.Rows(Row).SetCustomData("IsErased", "True")
                                        ' A row whose keys are all matched is fully recoloured. A
                                        ' key can match at most once per occurrence, so a row
                                        ' usually matches all of its keys only when it holds a
                                        ' single key.
                                        If DeletionCount = KeyList.Split(";").Length Then           'Mark Complete Rows
                                            'Loop Through all Cells & Mark it as False. Each time we find a True
                                            'set it to false & then set the original to True
                                            For cell As Integer = 0 To tbl.Columns.Count - 1
                                                If tbl.Cells(Row, cell).Value Is Nothing = False Then
                                                    Dim oContents As CellContent = tbl.Cells(Row, cell).Contents(0)
                                                    Try
                                                    If tbl.Cells(Row, cell).GetCustomData("CellColor") Is Nothing = False Then
                                                        Dim CellColor As Integer = tbl.Cells(Row, cell).GetCustomData("CellColor")
                                                        If oContents.ContentColor.ColorIndex <> CellColor And tbl.Cells(0, 0).Contents(0).ContentColor.ColorIndex <> CellColor Then
                                                            tbl.Cells(Row, cell).SetCustomData("CellColor", oContents.ContentColor.ColorIndex)
                                                        End If

                                                        If tbl.Cells(0, 0).Contents(0).ContentColor = Colors.Color.FromColor(System.Drawing.Color.Red) Then
                                                            oContents.ContentColor = Colors.Color.FromColor(System.Drawing.Color.White)
                                                        Else
                                                            oContents.ContentColor = Colors.Color.FromColor(System.Drawing.Color.Red)
                                                        End If
                                                    End If
                                                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                    End Try
                                                End If
                                            Next
                                        Else 'Mark only the Qty is Deleted
                                            For i As Integer = 0 To tbl.Columns.Count - 1
                                                Dim ValueExists1 As Boolean = True
                                                Dim ColumnName As String                  'AC1016
                                                Try                                       'AC1016
                                                    ColumnName = CType(tbl.Columns(i).GetCustomData("ColumnName"), String)
                                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                    ValueExists1 = False
                                                End Try
                                                If ValueExists1 Then
                                                    If ColumnName.ToUpperInvariant = "QTY" Or ColumnName.ToUpperInvariant = "QUANTITY" Then
                                                        Dim oContents As CellContent = tbl.Cells(Row, i).Contents(0)
                                                        Try
                                                        If tbl.Cells(Row, i).GetCustomData("CellColor") Is Nothing = False Then
                                                            Dim CellColor As Integer = tbl.Cells(Row, i).GetCustomData("CellColor")
                                                            If oContents.ContentColor.ColorIndex <> CellColor And tbl.Cells(0, 0).Contents(0).ContentColor.ColorIndex <> CellColor Then
                                                                tbl.Cells(Row, i).SetCustomData("CellColor", oContents.ContentColor.ColorIndex)
                                                            End If

                                                            If tbl.Cells(0, 0).Contents(0).ContentColor = Colors.Color.FromColor(System.Drawing.Color.Red) Then
                                                                oContents.ContentColor = Colors.Color.FromColor(System.Drawing.Color.White)
                                                            Else
                                                                oContents.ContentColor = Colors.Color.FromColor(System.Drawing.Color.Red)
                                                            End If
                                                        End If
                                                        Exit For                                'Dont check for columns
                                                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                        End Try
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                    SymTrans.Commit()
                Catch ex As System.Exception
                    SymTrans.Abort()
                Finally
                    SymTrans.Dispose()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when a command is cancelled. The first thing it does is clear the active-command flag.
    ''' </summary>
    Private Sub CommandCancelledHandler(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
        If ActiveDWGDocument Is Nothing Then Exit Sub
        ' The flag is cleared for every cancelled command, not only for the copy-like commands
        ' handled below.
        IsCommandActive = False

        ' Only COPY, _COPY and GRIP_STRETCH are treated specially here, because a cancelled copy
        ' or grip stretch can leave newly appended symbols that still have to be registered.
        If e.GlobalCommandName.ToUpperInvariant = "COPY" Or e.GlobalCommandName.ToUpperInvariant = "_COPY" Or e.GlobalCommandName.ToUpperInvariant = "GRIP_STRETCH" Then
            If NewSymbols.Count > 0 Then
                Dim GetAllParameters As Boolean = True
                Dim Setting1 As Settings = CUtility.ReadData(Core.Application.DocumentManager.MdiActiveDocument)
                Dim CountList As New Collection
                Dim LineNoList As New Collection
                Dim ISOPrefix As String = String.Empty
                If Setting1.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
                    ISOPrefix = CUtility.GetISOPrefix(ActiveDWGDocument)
                End If
                Dim SProp As New SymbolProperty(ActiveDWGDocument)
                Dim CProp As New ConnectionProperties(ActiveDWGDocument)

                ' Symbols already erased, or erased through an erased owner, are ignored. They
                ' stay in the collections only until the reset below.
                For Each oID As ObjectId In NewSymbols
                    If Not (oID.IsErased Or oID.IsEffectivelyErased) Then
                        ' CountList and LineNoList are created once before the loop and shared
                        ' across the calls, so each symbol added can see counts and line numbers
                        ' gathered from the earlier ones.
                        AddNewItemsToActiveHyDrawSystem(oID, GetAllParameters, ISOPrefix, Setting1, CountList, LineNoList, SProp, CProp)
                        ' A symbol registered here is taken out of the item-ID queue so that it is
                        ' not processed a second time.
                        SymbolsToProcessForItemID.Remove(oID)
                    End If
                Next
            End If
            ' The three tracking collections are replaced with new empty ones, so nothing
            ' collected during the cancelled command is carried into the next command.
            NewSymbols = New ObjectIdCollection
            SymbolsToProcessForItemID = New ObjectIdCollection
            ModifiedObjects = New ObjectIdCollection        'AC1018-Enable Only to be processed end of Command

            ' Subscribers are notified at most once per cancel. The flag is then reset so the next
            ' command starts clean.
            If ActiveSystemUpdated Then
                RaiseEvent ActiveHyDrawSystemUpdated(Nothing, ActiveDWGDocument)
            End If
            ActiveSystemUpdated = False
        End If
    End Sub

    ''' <summary>
    ''' Runs before each command and always forwards CommandWillStart to subscribers first, even for
    ''' an empty command name or U.
    ''' </summary>
    Private Sub CommandWillStartHandler(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
        If ActiveDWGDocument Is Nothing Then Exit Sub
        RaiseEvent CommandWillStart(sender, e)
        ' An empty command name or U returns before IsCommandActive is set. The flag keeps
        ' whatever value it already had.
        If e.GlobalCommandName = "" Or e.GlobalCommandName.ToUpperInvariant = "U" Then Exit Sub
        IsCommandActive = True

        ' CommandsToExcludeForSlowness is checked against the upper-cased global name, so its
        ' entries must be upper case. For a listed command the append, modify, erase, reappend and
        ' unappend handlers are detached, and the database changes made while it runs are not
        ' tracked by them. ObjectReappended shares OnObjectAppended, so that handler is removed
        ' once for each event.
        If CommandsToExcludeForSlowness.Contains(e.GlobalCommandName.ToUpperInvariant) Then
            RemoveHandler ActiveDWGDocument.Database.ObjectAppended, AddressOf OnObjectAppended
            RemoveHandler ActiveDWGDocument.Database.ObjectModified, AddressOf ObjectModifiedHandler
            RemoveHandler ActiveDWGDocument.Database.ObjectErased, AddressOf ObjectErasedHandler
            RemoveHandler ActiveDWGDocument.Database.ObjectReappended, AddressOf OnObjectAppended
            RemoveHandler ActiveDWGDocument.Database.ObjectUnappended, AddressOf OnObjectUnappended
        End If
    End Sub

End Class
