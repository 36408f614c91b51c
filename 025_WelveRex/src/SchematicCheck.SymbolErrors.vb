' Validates schematic symbols and envelope polylines for the check form.
' IsFirstOrLastStackedEntity reads a symbol's StackData XData and orders the stack members by the
' edge of their extents along the stack direction. It then asks
' IsFirstOrLastStackedSymbolConnected whether an end symbol's port meets its neighbour, and
' AddSymbolPortHandle uses that answer to decide which port blocks go into SymbolPortHandle. The
' two error checks collect missing or duplicate item IDs, missing model codes and parts-list
' exclusions into per-handle, comma-joined messages. Duplicates are detected across calls through
' the running collections EnvNamesCol and CompNamesCol.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports InstrTabUpdate
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.VisualBasic
Imports Autodesk.AutoCAD.Colors
Imports OGCConstant
Imports System.Data.OleDb
Imports System.Text
Imports System.Windows
Imports System.IO.Directory
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Exception
Imports Autodesk.AutoCAD.Windows
Imports System.Windows.Forms
Imports VestUtility.Common
Imports System.Windows.Interop
Imports RenneRo
Imports System.Data.SqlClient
Imports VestUtility
Imports HyDrawCAD2021_Utility

Partial Public Class SchematicCheck
    Inherits System.Windows.Forms.Form

#Region "Variable Declaration"


#End Region

#Region "Function to check if the Blockreference is the First or last entity"
    ''' <summary>
    ''' Returns True only when the symbol is at one end of its stack and its port does not meet the
    ''' next symbol along the stack. A middle symbol, a symbol without StackData, or an end symbol
    ''' whose port is connected all leave the result False.
    ''' </summary>
    Private Function IsFirstOrLastStackedEntity(ByVal oEntity As BlockReference) As Boolean

        Dim FalseValue As Boolean = False
        Dim xDataCount, StackSide As Integer
        Dim oSecondStackEntity As BlockReference
        Dim StackEntityCol As New Dictionary(Of Double, BlockReference)
        Dim myDB As Database = oDoc.Database
        Dim acTrans As Transaction

        ' Opens its own transaction from the database's manager, which is nested inside the
        ' caller's if one is already open. It is committed on success, aborted on an AutoCAD
        ' runtime exception and disposed in every case.
        acTrans = myDB.TransactionManager.StartTransaction
        Try

            xDataCount = 0
            Dim StackEntityIDCol As New ObjectIdCollection

            '/---------------get the xdata of the current Symbol---------------/
            Dim myEntityXdata As ResultBuffer = oEntity.GetXDataForApplication("StackData")

            If Not IsNothing(myEntityXdata) Then

                For Each typedValue In myEntityXdata

                    ' Each 1000 (string) entry is read as the handle of one stack member. The list
                    ' must include this symbol's own handle for it to be recognised as first or
                    ' last.
                    If typedValue.TypeCode.ToString.Equals("1000") Then

                        StackEntityIDCol.Add(myDB.GetObjectId(False, New Handle(CLng(typedValue.Value)), 0))

                    End If

                    ' Only the first 1070 (16-bit integer) entry sets the stack side; xDataCount
                    ' stops later ones from overwriting it.
                    If xDataCount = 0 Then

                        If typedValue.TypeCode.ToString.Equals("1070") Then

                            StackSide = CType(typedValue.Value, Integer)

                            xDataCount = xDataCount + 1

                        End If

                    End If

                Next


                For Each oId As ObjectId In StackEntityIDCol

                    oSecondStackEntity = CType(acTrans.GetObject(oId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockReference)

                    Dim oSecondStackEntityExtents As Extents3d = oSecondStackEntity.GeometryExtentsBestFit

                    Dim oEntityMaxPt As Point3d = oSecondStackEntityExtents.MaxPoint

                    ' Sides 1 and 2 stack along Y and sides 3 and 4 along X. The key is the top or
                    ' right edge of the member's best-fit extents, and any other side value adds
                    ' no entry.
                    If StackSide = 1 Or StackSide = 2 Then

                        Dim YVal As Double = oEntityMaxPt.Y

                        StackEntityCol.Add(YVal, oSecondStackEntity)

                    ElseIf StackSide = 3 Or StackSide = 4 Then

                        Dim XVal As Double = oEntityMaxPt.X

                        StackEntityCol.Add(XVal, oSecondStackEntity)

                    End If

                Next

                Dim SortedList As List(Of Double) = StackEntityCol.Keys.ToList

                ' The ascending sort puts the lowest or leftmost member first. Example: side 1
                ' with members at max Y 10, 20 and 30 gives keys [10, 20, 30]. The symbol keyed 10
                ' is tested against the one keyed 20, and the one keyed 30 is also tested against
                ' 20. The one keyed 20 matches neither end, so its result stays False.
                SortedList.Sort()

                '/---------------if the first entry in the sorted list has the same handle value as our entity first/bottom most Check------------------/

                If StackEntityCol.Item(SortedList(0)) = oEntity Then

                    ' A connected end is properly joined and gives False; an unconnected end gives
                    ' True.
                    If IsFirstOrLastStackedSymbolConnected(acTrans, StackEntityCol.Item(SortedList(0)), StackEntityCol.Item(SortedList(1)), StackSide) Then

                        FalseValue = False

                    Else

                        FalseValue = True

                    End If

                ElseIf StackEntityCol.Item(SortedList(SortedList.Count - 1)) = oEntity Then

                    If IsFirstOrLastStackedSymbolConnected(acTrans, StackEntityCol.Item(SortedList(SortedList.Count - 1)), StackEntityCol.Item(SortedList(SortedList.Count - 2)), StackSide) Then

                        FalseValue = False

                    Else

                        FalseValue = True

                    End If

                End If

            End If

            acTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try

        Return FalseValue

    End Function
#End Region

#Region "Function to check if the Last or First Stacked symbol has a port and is connected to the first entity"
    Private Function IsFirstOrLastStackedSymbolConnected(ByVal acTrans As Transaction, FirstEntity As BlockReference, SecondEntity As BlockReference, ByVal StackSide As Integer) As Boolean

        ' The document stays locked for the whole scan and is released in the Finally block,
        ' including on the early returns.
        Dim oDBLockDoc As DocumentLock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, "SchematicCheck", "SchematicCheck", False)
        Dim Port As BlockReference
        Dim btr As BlockTableRecord
        Dim PortBlkEnumerator As BlockTableRecordEnumerator
        Dim oletinitialdimention, oletfinaldimention As Point3d

        Try

            btr = acTrans.GetObject(FirstEntity.BlockTableRecord, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            PortBlkEnumerator = btr.GetEnumerator()

            ' Walks the entities inside FirstEntity's block definition and keeps the first nested
            ' reference whose upper-cased name equals SymbolPortBlockName, so that constant can
            ' only match if it is upper case.
            While PortBlkEnumerator.MoveNext()

                Dim oDbObj As DBObject = acTrans.GetObject(PortBlkEnumerator.Current, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                If TypeOf oDbObj Is BlockReference Then

                    Dim oBlkRef As BlockReference = CType(oDbObj, BlockReference)

                    If oBlkRef.Name.ToUpper = SymbolPortBlockName Then Port = oBlkRef : Exit While

                End If

            End While

            oletfinaldimention = SecondEntity.GeometryExtentsBestFit.MaxPoint

            oletinitialdimention = SecondEntity.GeometryExtentsBestFit.MinPoint

            If Port Is Nothing Then Return False

            ' The port's position is in block definition coordinates. BlockTransform maps it into
            ' the drawing so it can be compared with the neighbour's extents.
            Dim TransformedPt As Point3d = Port.Position.TransformBy(FirstEntity.BlockTransform)

            ' The port counts as connected when its coordinate along the stack lies within 0.1 of
            ' either the near or far edge of the neighbour. Example: side 1, transformed port Y
            ' 20.05, neighbour extents Y 10 to 20, so |20.05 − 20| = 0.05 < 0.1 and the result is
            ' True.
            If StackSide = 1 Or StackSide = 2 Then

                If Math.Abs(TransformedPt.Y - oletfinaldimention.Y) < 0.1 Or Math.Abs(TransformedPt.Y - oletinitialdimention.Y) < 0.1 Then

                    Return True

                End If

            ElseIf StackSide = 3 Or StackSide = 4 Then

                If Math.Abs(TransformedPt.X - oletfinaldimention.X) < 0.1 Or Math.Abs(TransformedPt.X - oletinitialdimention.X) < 0.1 Then

                    Return True

                End If

            End If

        Finally
            If Not oDBLockDoc Is Nothing Then oDBLockDoc.Dispose()
        End Try

        Return False

    End Function
#End Region

#Region "Function to Add the Symbols which can be navigated"
    ''' <summary>
    ''' Registers a symbol's port blocks for navigation. Non-stacked symbols always qualify; stacked
    ''' ones qualify only when IsFirstOrLastStackedEntity reports an unconnected end.
    ''' </summary>
    Private Sub AddSymbolPortHandle(ByVal acTrans As Transaction, ByVal blkRef As BlockReference)
        Dim AddPortHandle As Boolean = False

        Dim acblkTblRec As BlockTableRecord
        acblkTblRec = acTrans.GetObject(blkRef.BlockTableRecord,
                                     Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        Dim oTblRecIterator As BlockTableRecordEnumerator = acblkTblRec.GetEnumerator()

        If IsStack(blkRef) Then

            If IsFirstOrLastStackedEntity(blkRef) Then

                AddPortHandle = True

            End If

        Else

            AddPortHandle = True

        End If


        If AddPortHandle Then

            While oTblRecIterator.MoveNext()

                Dim oDbObj As DBObject = acTrans.GetObject(oTblRecIterator.Current,
                                                      Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                If TypeOf oDbObj Is BlockReference Then
                    Dim oInsertedBlkRef As BlockReference = oDbObj

                    If oInsertedBlkRef.Name.ToUpper = SymbolPortBlockName Then

                        ' The key joins the port's handle inside the block definition with the
                        ' inserting symbol's handle, e.g. "1234&5678", because several insertions
                        ' of one block share the same port definition. The value is the symbol's
                        ' ObjectId, and an existing key is skipped, so repeated calls add nothing
                        ' new.
                        If Not SymbolPortHandle.ContainsKey(oInsertedBlkRef.ObjectId.Handle.Value.ToString & "&" & blkRef.ObjectId.Handle.Value.ToString) Then _
                                            SymbolPortHandle.Add(oInsertedBlkRef.ObjectId.Handle.Value.ToString & "&" & blkRef.ObjectId.Handle.Value.ToString, blkRef.ObjectId)

                    End If

                End If

            End While
        End If

    End Sub
#End Region

#Region "Function to Check for Envelope Errors"
    ''' <summary>
    ''' Records envelope errors for one polyline in EnvelopeErrorDict, keyed by the entity's handle
    ''' value converted to a string. Several errors for the same handle are joined with commas.
    ''' </summary>
    Private Sub CheckForEnvelopeErrors(ByVal acTrans As Transaction, ByVal oEntity As Entity, ByVal hydrwComp As Object, EnvelopeErrorDict As Dictionary(Of String, String))

        Dim EnvCount As Integer = 0
        Dim inc, Occurence As Integer
        Dim oEnvData As String = String.Empty
        Dim errString As String

        ' The cast requires oEntity to be a Polyline, and the lookup runs even when the envelope
        ' check box is cleared.
        oEnvData = oSymbolproperty.GetEnvelopeItemID(CType(oEntity, Polyline), acTrans)

        If ChkEnvelope.Checked Then

            If oEnvData = String.Empty Then

                EnvCount = EnvCount + 1

                If Not EnvelopeErrorDict.ContainsKey(oEntity.ObjectId.Handle.Value) Then

                    EnvelopeErrorDict.Add(oEntity.ObjectId.Handle.Value, oResManager.GetString("ItemidMissing"))

                Else

                    errString = EnvelopeErrorDict.Item(oEntity.ObjectId.Handle.Value)

                    EnvelopeErrorDict.Item(oEntity.ObjectId.Handle.Value) = errString & ("," + oResManager.GetString("ItemidMissing"))


                End If

            Else

                ' The ID is added before counting, so it always matches itself once, and a count
                ' above 1 means an earlier call already saw the same ID. Only the later entity is
                ' flagged, because the first one was alone in the collection when it was checked.
                EnvNamesCol.Add(oEnvData)

                Occurence = 0

                ' The loop starts at 1 to match the collection's one-based indexing.
                For inc = 1 To EnvNamesCol.Count

                    If EnvNamesCol.Item(inc) = oEnvData Then

                        Try

                            '/---------------if so then increment the value and assign it to the dictionary------------------/
                            Occurence = Occurence + 1

                            '/---------------If the Count is more than 1( that is the current item being equal to the item in dictionary), then there is a duplicate item. So throw error------------------/
                            If Occurence > 1 Then

                                If Not (EnvelopeErrorDict.ContainsKey(oEntity.ObjectId.Handle.Value)) Then

                                    EnvelopeErrorDict.Add(oEntity.ObjectId.Handle.Value, oResManager.GetString("DuplicateItemid"))

                                Else

                                    errString = EnvelopeErrorDict.Item(oEntity.ObjectId.Handle.Value)

                                    ' Keeps the duplicate message from being appended twice for
                                    ' the same handle.
                                    If Not errString.Contains(oResManager.GetString("DuplicateItemid")) Then

                                        EnvelopeErrorDict.Item(oEntity.ObjectId.Handle.Value) = errString & ("," + oResManager.GetString("DuplicateItemid"))

                                    End If

                                End If

                            End If

                        Catch ex As System.Exception
                        End Try

                    End If

                Next

            End If

            ' hydrwComp is late bound. The model code and parts-list checks run whatever the item
            ' ID outcome, and each adds its own message.
            If hydrwComp.ModelData.Item("ModelCode").Value = "" Then

                If Not (EnvelopeErrorDict.ContainsKey(oEntity.ObjectId.Handle.Value)) Then

                    EnvelopeErrorDict.Add(oEntity.ObjectId.Handle.Value, oResManager.GetString("ModelCodeMissing"))

                Else


                    errString = EnvelopeErrorDict.Item(oEntity.ObjectId.Handle.Value)

                    EnvelopeErrorDict.Item(oEntity.ObjectId.Handle.Value) = errString & ("," + oResManager.GetString("ModelCodeMissing"))

                End If

            End If

            If hydrwComp.InternalProperties.Item("IncludedInPartsList").Value = False Then

                If Not (EnvelopeErrorDict.ContainsKey(oEntity.ObjectId.Handle.Value)) Then

                    EnvelopeErrorDict.Add(oEntity.ObjectId.Handle.Value, oResManager.GetString("ItemNotIncludedInPartsList"))

                Else

                    errString = EnvelopeErrorDict.Item(oEntity.ObjectId.Handle.Value)

                    EnvelopeErrorDict.Item(oEntity.ObjectId.Handle.Value) = errString & ("," + oResManager.GetString("ItemNotIncludedInPartsList"))

                End If

            End If

        End If

    End Sub

#End Region

#Region "Function to Check for Component Errors"
    ''' <summary>
    ''' Runs the same checks as CheckForEnvelopeErrors on a component entity, with these
    ''' differences: the ID comes from the entity's ObjectId, the gate is ChkComponents, duplicates
    ''' are tracked in CompNamesCol, and errors go to the class-level ComponentErrorDict rather than
    ''' a passed-in dictionary.
    ''' </summary>
    Private Sub CheckForComponentErrors(ByVal oEntity As Entity, ByVal hydrwComp As Object)

        Dim ComponentCount As Integer = 0
        Dim inc, Occurence As Integer
        Dim oCompData As String = String.Empty
        Dim errString As String

        oCompData = oSymbolproperty.GetItemID(oEntity.ObjectId)

        If ChkComponents.Checked Then

            If oCompData = String.Empty Then

                ComponentCount = ComponentCount + 1

                If Not ComponentErrorDict.ContainsKey(oEntity.ObjectId.Handle.Value) Then

                    ComponentErrorDict.Add(oEntity.ObjectId.Handle.Value, oResManager.GetString("ItemidMissing"))

                Else

                    errString = ComponentErrorDict.Item(oEntity.ObjectId.Handle.Value)

                    ComponentErrorDict.Item(oEntity.ObjectId.Handle.Value) = errString & ("," + oResManager.GetString("ItemidMissing"))


                End If

            Else

                ' As with envelopes, only the second and later entities carrying the same ID get
                ' the duplicate message.
                CompNamesCol.Add(oCompData)

                Occurence = 0

                For inc = 1 To CompNamesCol.Count

                    If CompNamesCol.Item(inc) = oCompData Then

                        Try

                            '/---------------if so then increment the value and assign it to the dictionary------------------/
                            Occurence = Occurence + 1

                            '/---------------If the Count is more than 1( that is the current item being equal to the item in dictionary), then there is a duplicate item. So throw error------------------/
                            If Occurence > 1 Then

                                If Not ComponentErrorDict.ContainsKey(oEntity.ObjectId.Handle.Value) Then

                                    ComponentErrorDict.Add(oEntity.ObjectId.Handle.Value, oResManager.GetString("DuplicateItemid"))

                                Else

                                    errString = ComponentErrorDict.Item(oEntity.ObjectId.Handle.Value)

                                    If Not errString.Contains(oResManager.GetString("DuplicateItemid")) Then

                                        ComponentErrorDict.Item(oEntity.ObjectId.Handle.Value) = errString & ("," + oResManager.GetString("DuplicateItemid"))

                                    End If

                                End If

                            End If

                        Catch ex As System.Exception
                        End Try

                    End If

                Next

            End If

            ' A blank model code is reported even when the item ID check already recorded an error
            ' for this handle; the new message is appended after a comma.
            If hydrwComp.ModelData.Item("ModelCode").Value = "" Then

                If Not ComponentErrorDict.ContainsKey(oEntity.ObjectId.Handle.Value) Then

                    ComponentErrorDict.Add(oEntity.ObjectId.Handle.Value, oResManager.GetString("ModelCodeMissing"))

                Else

                    errString = ComponentErrorDict.Item(oEntity.ObjectId.Handle.Value)

                    ComponentErrorDict.Item(oEntity.ObjectId.Handle.Value) = errString & ("," + oResManager.GetString("ModelCodeMissing"))

                End If

            End If

            ' A False IncludedInPartsList flag adds its message last, so a component failing every
            ' check ends up with up to four comma-separated messages.
            If hydrwComp.InternalProperties.Item("IncludedInPartsList").Value = False Then

                If Not ComponentErrorDict.ContainsKey(oEntity.ObjectId.Handle.Value) Then

                    ComponentErrorDict.Add(oEntity.ObjectId.Handle.Value, oResManager.GetString("ItemNotIncludedInPartsList"))

                Else

                    errString = ComponentErrorDict.Item(oEntity.ObjectId.Handle.Value)

                    ComponentErrorDict.Item(oEntity.ObjectId.Handle.Value) = errString & ("," + oResManager.GetString("ItemNotIncludedInPartsList"))

                End If

            End If

        End If

    End Sub
#End Region


End Class
