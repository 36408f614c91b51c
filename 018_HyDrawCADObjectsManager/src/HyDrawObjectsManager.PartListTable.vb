' Keeps parts-list tables in the active drawing in step with a changed symbol property.
' UpdatePartListTable finds every entity tagged with the VESTHyDrawPartsList extended-data
' application. For each table among them it walks the rows, matching each row's stored Handle
' custom data against the changed item and the symbol handle. On a matching row that is not
' erased, it rewrites the cell whose column custom data names the property, or for assembly and
' item IDs it rebuilds the ITEMID cell using the configured separator. The first changed row is
' flagged IsChanged and the table's XData is reset, all in one transaction under a document lock
' that is committed at the end.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD2021_Utility.CUtility
Imports HyDrawCAD2021_Utility.CFileIO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports System.Reflection

Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager.CUtilityObjects
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_Utility
Imports iDrawingData
Imports HyDrawSystem
Imports Autodesk.AutoCAD.GraphicsSystem

Partial Public Class HyDrawObjectsManager
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

    ''' <summary>
    ''' Settings loaded from the document at the start of every UpdatePartListTable call. Being
    ''' Shared, it holds whatever the most recent call loaded, and the ITEMID branch reads its
    ''' ComponentItemIDSeparator.
    ''' </summary>
    Private Shared drgSettings As HyDrawCAD2021_Utility.Settings

    ''' <summary>
    ''' oSymbolHandle is the handle of the symbol whose property changed, and oProp carries the
    ''' property and its new value. ItemChanged is searched for in each row's Handle text. If it
    ''' contains SYS, the system branch runs; otherwise the symbol branch runs, which also needs
    ''' oSymbolHandle in the row. Each table has at most one row changed per call, because the row
    ''' loop stops after the first update.
    ''' </summary>
    Private Shared Sub UpdatePartListTable(oSymbolHandle As String, oProp As PropertySpec, ItemChanged As String)
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oSP = New SymbolProperty(doc)
        Dim PartList_Handle As String
        Dim sColName As String

        ' Reloaded on every call so the separator choice follows the current document's settings.
        drgSettings = ReadData(doc)

        ' A one-entry filter on the extended-data application name makes SelectAll return only
        ' tagged entities, whatever their type. Entities that are not tables are skipped further
        ' down.
        Dim pEntityTypes(0) As TypedValue
        pEntityTypes.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList"), 0)
        Dim selectionFilter As New SelectionFilter(pEntityTypes)
        Dim promptResult As PromptSelectionResult
        promptResult = doc.Editor.SelectAll(selectionFilter)

        Dim selectionSet As SelectionSet
        selectionSet = promptResult.Value
        ' Any status other than OK, such as a drawing with no tagged entity, ends the method with
        ' nothing opened or changed.
        If promptResult.Status = PromptStatus.OK Then
            selectionSet = promptResult.Value
            If Not (selectionSet Is Nothing) Then
                ' Every table is edited in this single transaction. The document lock is held for
                ' the whole edit and released in Finally together with the transaction.
                Dim oTrans As Transaction = doc.Database.TransactionManager.StartTransaction()
                Dim oDocLock As DocumentLock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try
                    Dim oObjectIDs As ObjectId()
                    Dim myId As ObjectId
                    oObjectIDs = selectionSet.GetObjectIds()
                    For Each myId In oObjectIDs
                        ' Each entity is opened for read; only tables are upgraded to write.
                        Dim xObj As Entity = oTrans.GetObject(myId, OpenMode.ForRead)

                        If TypeOf xObj Is Table Then
                            Dim oTable = CType(xObj, Table)
                            Dim irow As Integer, icol As Integer, QTY As Integer, ItemQty As Integer, ColValue As String
                            Dim sComp As String, IsUpdated As Boolean, PartList_Qty As String
                            ' Upgraded before the row walk because any matching row may write
                            ' cells, custom data or XData.
                            oTable.UpgradeOpen()
                            ' IsUpdated belongs to the table, not the row. Once a row sets it, the
                            ' row loop stops and the table's XData is rewritten after the loop.
                            IsUpdated = False
                            For irow = 0 To oTable.Rows.Count - 1
                                Dim IsSuccess As Boolean
                                IsSuccess = True
                                Try
                                    ' A row without Handle custom data makes GetCustomData throw.
                                    ' The row is then treated as not belonging to any symbol and
                                    ' skipped.
                                    PartList_Handle = CStr(oTable.Rows(irow).GetCustomData("Handle"))
                                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                    IsSuccess = False
                                End Try
                                If IsSuccess = True Then
                                    ' A substring test with both sides upper-cased. A row matches
                                    ' if its Handle text contains ItemChanged anywhere, so an
                                    ' empty ItemChanged matches every row that has a Handle.
                                    If PartList_Handle.ToUpperInvariant.Contains(ItemChanged.ToUpperInvariant) = True Then
                                        Dim IsErased As String
                                        ' A row without IsErased custom data counts as not erased.
                                        ' Only a stored value of TRUE, in any letter case, skips
                                        ' the row.
                                        Try
                                            IsErased = CStr(oTable.Rows(irow).GetCustomData("IsErased"))
                                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                            IsErased = "False"
                                        End Try

                                        If IsErased.ToUpperInvariant <> "TRUE" Then
                                            ' In the system branch every matching row is
                                            ' considered, with no check against oSymbolHandle.
                                            If ItemChanged.ToUpperInvariant.Contains("SYS") Then
                                                ' RowQuantity supplies the starting quantity, which
                                                ' is kept when the table has no column named QTY or
                                                ' QUANTITY.
                                                QTY = RowQuantity(oTable, irow)
                                                For icol = 0 To oTable.Columns.Count - 1
                                                    Dim IsSuccess_Col As Boolean
                                                    IsSuccess_Col = True
                                                    Try
                                                        ' Columns are identified by their ColumnName custom
                                                        ' data, not by header text. A column without that
                                                        ' data throws here and is skipped.
                                                        sColName = CStr(oTable.Columns(icol).GetCustomData("ColumnName"))
                                                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                        IsSuccess_Col = False
                                                    End Try

                                                    If IsSuccess_Col = True Then
                                                        ' QTY is read for this row before the columns are
                                                        ' walked, so the quantity column may come before or
                                                        ' after the property column.
                                                        If sColName.ToUpperInvariant = "QTY" Or sColName.ToUpperInvariant = "QUANTITY" Then
                                                            ' A cell that CInt cannot convert raises an
                                                            ' exception that is not an AutoCAD runtime
                                                            ' exception. It passes the Catch at the end, and the
                                                            ' transaction is disposed without Commit.
                                                            QTY = CInt(oTable.Cells(irow, icol).Value)
                                                        End If

                                                        If oProp.InternalName.ToUpperInvariant = sColName.ToUpperInvariant Then
                                                            ' An empty cell is given an empty string so the
                                                            ' upper-case comparisons below have text to work on.
                                                            If oTable.Cells(irow, icol).Value Is Nothing Then
                                                                oTable.Cells(irow, icol).Value = ""
                                                            End If
                                                            Dim valueOfAttr As String
                                                            valueOfAttr = oProp.Value
                                                            ' For numerical properties the comparison value is
                                                            ' the per-unit value times the row quantity. A value
                                                            ' of 2.5 with QTY 4 gives 10, held as the string of
                                                            ' that Double. A blank value stays blank.
                                                            If oProp.Datatype = PropertySpec.EnumDataType.Numerical Then
                                                                If oProp.Value.Trim <> "" Then
                                                                    valueOfAttr = CDbl(oProp.Value) * QTY
                                                                End If
                                                            End If

                                                            Dim sSystem As String
                                                            ' A property name with a braced unit also lets the
                                                            ' cell match when it shows that unit. For value 10
                                                            ' and name Length {mm}, LastIndexOf keeps {mm}, and
                                                            ' the two replacements give 10 (mm).
                                                            If oProp.Name.Contains("{") Then
                                                                sSystem = valueOfAttr + " " + oProp.Name.Remove(0, oProp.Name.LastIndexOf("{"))
                                                                sSystem = sSystem.Replace("{", "(")
                                                                sSystem = sSystem.Replace("}", ")")
                                                            Else
                                                                sSystem = valueOfAttr
                                                            End If

                                                            ' The cell is rewritten only when it matches neither
                                                            ' the bare value nor the value with its unit; either
                                                            ' form counts as already current. The raw
                                                            ' oProp.Value and its datatype, not the multiplied
                                                            ' figure, are what SetCustomData receives.
                                                            If oTable.Cells(irow, icol).Value.ToUpperInvariant <> valueOfAttr.ToUpperInvariant Then
                                                                If oTable.Cells(irow, icol).Value.ToUpperInvariant <> sSystem.ToUpperInvariant Then
                                                                    SetCustomData(oTable, irow, icol, oProp.InternalName.ToUpperInvariant, oProp.Value, oProp.Datatype)
                                                                    'Entity should be non-erased
                                                                    IsUpdated = True
                                                                    ' Leaving the column loop here means later columns
                                                                    ' of this row, including a quantity column, are not
                                                                    ' read.
                                                                    Exit For
                                                                End If
                                                            End If

                                                        End If
                                                    End If
                                                Next
                                                ' The first updated row is flagged IsChanged, and
                                                ' the walk over this table's rows ends.
                                                If IsUpdated = True Then
                                                    oTable.Rows(irow).SetCustomData("IsChanged", "True")
                                                    Exit For
                                                End If
                                            Else
                                                ' Symbol rows must also contain oSymbolHandle in
                                                ' their Handle text. This test is case-sensitive,
                                                ' unlike the ItemChanged test above.
                                                If PartList_Handle.Contains(oSymbolHandle) = True Then
                                                    ItemQty = RowQuantity(oTable, irow)
                                                    For icol = 0 To oTable.Columns.Count - 1
                                                        Dim IsSuccess_Col As Boolean
                                                        IsSuccess_Col = True
                                                        Try
                                                            sColName = CStr(oTable.Columns(icol).GetCustomData("ColumnName"))

                                                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                            IsSuccess_Col = False
                                                        End Try

                                                        If IsSuccess_Col = True Then

                                                            ' Assembly and item ID changes touch only the ITEMID
                                                            ' column, whose text is an address, a separator and
                                                            ' an item part. Every other column is passed over in
                                                            ' this branch.
                                                            If oProp.InternalName.ToUpperInvariant = "ASSEMBLYID" Or
                                                                        oProp.InternalName.ToUpperInvariant = "ITEMID" Then
                                                                If sColName.ToUpperInvariant = "ITEMID" Then
                                                                    Dim pSeparator As String = "."
                                                                    ' The separator is a dash when the settings say
                                                                    ' kDash, and a dot otherwise.
                                                                    If drgSettings.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                                                                        pSeparator = "-"
                                                                    End If

                                                                    Dim sAddress As String, sItemIDValue As String, NewItemIDValue As String
                                                                    Try
                                                                        ' The address is the text before the first
                                                                        ' separator: with a dot, A1.7 gives A1. If there is
                                                                        ' no separator, IndexOf returns -1 and Remove
                                                                        ' throws; an empty cell also throws. In both cases
                                                                        ' the address becomes empty.
                                                                        sAddress = oTable.Cells(irow, icol).Value.ToString.Remove(oTable.Cells(irow, icol).Value.ToString.IndexOf(pSeparator))
                                                                    Catch emptyItemID As System.Exception
                                                                        'cause exception: item id is empty or ""
                                                                        sAddress = String.Empty
                                                                    End Try


                                                                    ' sItemIDValue is the item part: A1.7 with address
                                                                    ' A1 leaves 7. With no address, the whole cell text
                                                                    ' is the item part.
                                                                    If sAddress <> String.Empty Then
                                                                        sItemIDValue = oTable.Cells(irow, icol).Value.ToString.Replace(sAddress + pSeparator, "")
                                                                    Else
                                                                        sItemIDValue = CStr(oTable.Cells(irow, icol).Value)
                                                                    End If

                                                                    If oProp.InternalName.ToUpperInvariant = "ASSEMBLYID" Then
                                                                        ' An assembly change keeps the item part and swaps
                                                                        ' the address, so A1.7 with new assembly B2 becomes
                                                                        ' B2.7. An empty new value with an existing address
                                                                        ' strips the cell to 7, and an unchanged address
                                                                        ' writes nothing.
                                                                        If sAddress.ToUpperInvariant <> oProp.Value.ToUpperInvariant And oProp.Value <> "" Then
                                                                            SetCustomData(oTable, irow, icol, "ITEMID", oProp.Value + pSeparator + sItemIDValue, oProp.Datatype)
                                                                        Else
                                                                            If sAddress.ToUpperInvariant <> oProp.Value.ToUpperInvariant Then
                                                                                SetCustomData(oTable, irow, icol, "ITEMID", sItemIDValue, oProp.Datatype)
                                                                            End If
                                                                        End If
                                                                    ElseIf oProp.InternalName.ToUpperInvariant = "ITEMID" Then
                                                                        'get QTY value
                                                                        Dim icolQTY As Integer, QtyValue As Integer
                                                                        ' The ITEMID branch reads the quantity straight from
                                                                        ' the QTY or QUANTITY column. A missing column or an
                                                                        ' unparsable cell leaves QtyValue at 0, which takes
                                                                        ' the single-item path below.
                                                                        For icolQTY = 0 To oTable.Columns.Count - 1
                                                                            Dim IsSuccess_Col_QTY As Boolean
                                                                            IsSuccess_Col_QTY = True
                                                                            Try
                                                                                sColName = CStr(oTable.Columns(icolQTY).GetCustomData("ColumnName"))
                                                                                If sColName.ToUpperInvariant = "QTY" Or sColName.ToUpperInvariant = "QUANTITY" Then
                                                                                    QtyValue = Integer.Parse(oTable.Cells(irow, icolQTY).Value)
                                                                                    Exit For  'get QTY Value and exit loop
                                                                                End If
                                                                            Catch ex As System.Exception
                                                                                IsSuccess_Col_QTY = False
                                                                            End Try

                                                                        Next

                                                                        ' The symbol is looked up in the database of
                                                                        ' ActiveDWGDocument by turning oSymbolHandle into a
                                                                        ' Handle with CLng. Whether it has an assembly ID
                                                                        ' decides whether oProp.Value is taken to begin with
                                                                        ' an address segment.
                                                                        Dim symDatabase As Database = ActiveDWGDocument.Database
                                                                        Dim tmpHandle As New Handle(CLng(oSymbolHandle))
                                                                        Dim ObjID As ObjectId = symDatabase.GetObjectId(False, tmpHandle, 0)
                                                                        Dim sValue As String = oSP.GetAssemblyID(ObjID)

                                                                        ' With a quantity above 1, only one segment of the
                                                                        ' new ID is kept. This is the segment that follows
                                                                        ' any assembly address.
                                                                        If QtyValue > 1 Then
                                                                            If sValue <> "" Then
                                                                                Dim sValue_temp As String
                                                                                ' With an assembly ID, the text after the first
                                                                                ' separator is cut at the next separator: B2.5.3
                                                                                ' gives 5. Without an assembly ID, the text before
                                                                                ' the first separator is used: 5.3 gives 5. If no
                                                                                ' such separator exists, Remove throws and the whole
                                                                                ' remaining text is used.
                                                                                sValue_temp = oProp.Value.ToString.Substring(oProp.Value.ToString.IndexOf(pSeparator) + 1)
                                                                                Try
                                                                                    NewItemIDValue = sValue_temp.ToString.Remove(sValue_temp.IndexOf(pSeparator))
                                                                                Catch
                                                                                    NewItemIDValue = sValue_temp.ToString
                                                                                End Try

                                                                            Else
                                                                                Try
                                                                                    NewItemIDValue = oProp.Value.ToString.Remove(oProp.Value.ToString.IndexOf(pSeparator))
                                                                                Catch
                                                                                    NewItemIDValue = oProp.Value.ToString
                                                                                End Try
                                                                            End If
                                                                            ' The new segment goes after the row's existing
                                                                            ' address when the cell has an address and its item
                                                                            ' part differs from the whole new value. Otherwise
                                                                            ' the bare segment is written, but only if it
                                                                            ' differs from the current item part.
                                                                            If sItemIDValue.ToUpperInvariant <> oProp.Value.ToUpperInvariant And sAddress <> "" Then
                                                                                SetCustomData(oTable, irow, icol, "ITEMID", sAddress + pSeparator + NewItemIDValue, oProp.Datatype)
                                                                            Else
                                                                                If sItemIDValue.ToUpperInvariant <> NewItemIDValue.ToUpperInvariant Then
                                                                                    SetCustomData(oTable, irow, icol, "ITEMID", NewItemIDValue, oProp.Datatype)
                                                                                End If
                                                                            End If
                                                                        Else
                                                                            ' With a quantity of 1 or less, the full new value
                                                                            ' is used. It is placed after the row's existing
                                                                            ' address when the symbol has an assembly ID and the
                                                                            ' cell has an address. Without an assembly ID, the
                                                                            ' full value replaces the cell text whenever the
                                                                            ' item part differs.
                                                                            If sValue <> "" Then
                                                                                If sItemIDValue.ToUpperInvariant <> oProp.Value.ToUpperInvariant And sAddress <> "" Then
                                                                                    SetCustomData(oTable, irow, icol, "ITEMID", sAddress + pSeparator + oProp.Value, oProp.Datatype)
                                                                                Else
                                                                                    If sItemIDValue.ToUpperInvariant <> oProp.Value.ToUpperInvariant Then
                                                                                        SetCustomData(oTable, irow, icol, "ITEMID", oProp.Value, oProp.Datatype)
                                                                                    End If
                                                                                End If
                                                                            Else
                                                                                If sItemIDValue.ToUpperInvariant <> oProp.Value.ToUpperInvariant Then
                                                                                    SetCustomData(oTable, irow, icol, "ITEMID", oProp.Value, oProp.Datatype)
                                                                                End If
                                                                            End If
                                                                        End If

                                                                    End If

                                                                    ' Reached whenever the ITEMID column is found, even
                                                                    ' if nothing was written above. The row is therefore
                                                                    ' still flagged IsChanged and the table's XData is
                                                                    ' still reset.
                                                                    IsUpdated = True
                                                                    Exit For
                                                                End If

                                                            Else

                                                                ' As in the SYS branch, ItemQty is read for this row
                                                                ' before the columns are walked.
                                                                If sColName.ToUpperInvariant = "QTY" Or sColName.ToUpperInvariant = "QUANTITY" Then
                                                                    ItemQty = CInt(oTable.Cells(irow, icol).Value)
                                                                End If

                                                                ' Other properties follow the same rewrite rule as
                                                                ' the system branch, using ItemQty. A cell whose
                                                                ' text is already current is then checked further
                                                                ' through its custom data.
                                                                If oProp.InternalName.ToUpperInvariant = sColName.ToUpperInvariant Then
                                                                    If oTable.Cells(irow, icol).Value Is Nothing Then
                                                                        oTable.Cells(irow, icol).Value = ""
                                                                    End If
                                                                    Dim valueOfAttr As String
                                                                    valueOfAttr = oProp.Value
                                                                    If oProp.Datatype = PropertySpec.EnumDataType.Numerical Then
                                                                        If oProp.Value.Trim <> "" Then
                                                                            valueOfAttr = CDbl(oProp.Value) * ItemQty
                                                                        End If
                                                                    End If

                                                                    ' bIsUpdate marks that the displayed text already
                                                                    ' matches, so only the stored custom data may be out
                                                                    ' of date.
                                                                    Dim bIsUpdate As Boolean
                                                                    bIsUpdate = False

                                                                    Dim sSystem As String
                                                                    If oProp.Name.Contains("{") Then
                                                                        sSystem = valueOfAttr + " " + oProp.Name.Remove(0, oProp.Name.LastIndexOf("{"))
                                                                        sSystem = sSystem.Replace("{", "(")
                                                                        sSystem = sSystem.Replace("}", ")")
                                                                    Else
                                                                        sSystem = valueOfAttr
                                                                    End If

                                                                    If oTable.Cells(irow, icol).Value.ToUpperInvariant <> valueOfAttr.ToUpperInvariant Then
                                                                        If oTable.Cells(irow, icol).Value.ToUpperInvariant <> sSystem.ToUpperInvariant Then
                                                                            SetCustomData(oTable, irow, icol, oProp.InternalName.ToUpperInvariant, oProp.Value, oProp.Datatype)

                                                                            'Entity should be non-erased
                                                                            IsUpdated = True
                                                                            Exit For
                                                                        Else
                                                                            bIsUpdate = True
                                                                        End If
                                                                    Else
                                                                        bIsUpdate = True
                                                                    End If

                                                                    If bIsUpdate = True Then
                                                                        Dim kVal As String = ""

                                                                        Try
                                                                            ' The value stored under the property's upper-case
                                                                            ' internal name is compared with the new value. A
                                                                            ' cell without that key throws; the Catch below
                                                                            ' leaves it untouched and records no update.
                                                                            kVal = CStr(oTable.Cells(irow, icol).GetCustomData(oProp.InternalName.ToUpperInvariant))
                                                                            If kVal.ToUpperInvariant <> oProp.Value.ToUpperInvariant Then
                                                                                oTable.Cells(irow, icol).SetCustomData(oProp.InternalName.ToUpperInvariant, oProp.Value)
                                                                                oTable.Cells(irow, icol).SetCustomData("DATATYPE", oProp.Datatype)
                                                                                Dim ccont As CellContent = oTable.Cells(irow, icol).Contents(0)
                                                                                'change cell color back to the stored color index
                                                                                Dim CellColor As Integer = CInt(oTable.Cells(irow, icol).GetCustomData("CellColor"))

                                                                                ' The content colour is restored from the ACI index
                                                                                ' saved in the cell's CellColor custom data. If that
                                                                                ' key is missing, the Catch skips the rest, and
                                                                                ' IsUpdated stays unset even though the two custom
                                                                                ' values above were already written.
                                                                                oTable.Cells(irow, icol).ContentColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(CellColor))

                                                                                IsUpdated = True
                                                                                Exit For

                                                                            End If
                                                                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                                        End Try
                                                                    End If

                                                                End If
                                                            End If
                                                        End If

                                                    Next
                                                    ' Same stop as in the system branch, so one updated
                                                    ' row per table.
                                                    If IsUpdated = True Then
                                                        oTable.Rows(irow).SetCustomData("IsChanged", "True")
                                                        Exit For
                                                    End If
                                                End If
                                            End If 'update information on entity that belongs to symbol handle and assembly id on that symbol
                                        End If
                                    End If
                                End If
                            Next

                            ' A changed table's extended data is replaced by the application name
                            ' plus a single real 0.0. RegisterXDataApp is called first with the
                            ' same name, because AutoCAD rejects XData that names an unregistered
                            ' application.
                            If IsUpdated = True Then
                                RegisterXDataApp(doc, oTrans, "VESTHyDrawPartsList")
                                Dim pReturnBuffer As ResultBuffer = New ResultBuffer()
                                pReturnBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList"))
                                pReturnBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, 0.0))
                                oTable.XData = pReturnBuffer
                            End If
                        End If 'end update slot of table line
                    Next 'end for each object id( assembly ids)

                    ' Committed once, after every tagged entity has been visited.
                    oTrans.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Only AutoCAD runtime exceptions are caught here, and they roll back every
                    ' table's edits. Any other exception leaves through Finally, where disposing
                    ' the uncommitted transaction discards the edits too.
                    oTrans.Abort()
                Finally
                    ' The transaction is disposed before the document lock is released.
                    oTrans.Dispose()
                    oDocLock.Dispose()
                End Try

            End If
        End If
    End Sub

End Class
