' Builds the rows of the parts-list DataTable from the selected drawing symbols and tags each
' symbol it visits with extended data naming its parent. ReadSymbols walks the selection inside
' one transaction and document lock, and it expands subsystem block references into their child
' symbols. ReadSymbol decides from the symbol's kind and the form's check boxes and flags whether
' to emit a component row, accessory rows or both. ReadDataFromSymbol then fills the rows, using
' the SubSystemAssembly and IsSubsystem fields set by the caller to prefix item IDs. The two
' helpers at the top post-process the table: one drops rows with quantity "NA", and one scales
' currency columns by quantity.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager
Imports Exception = Autodesk.AutoCAD.Runtime.Exception

Partial Public Class FPartsList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes every row whose Quantity cell equals "NA".
    ''' </summary>
    Private Sub RemoveDublicateRow()
        ' Walks from the last row down to index 0 so that RemoveAt never shifts a row that has not
        ' been visited yet.
        Dim i As Integer = partsListTable.Rows.Count - 1
        While i >= 0
            If partsListTable.Rows(i)("Quantity") = "NA" Then
                partsListTable.Rows.RemoveAt(i)
            End If
            i = i - 1
        End While
    End Sub

    ''' <summary>
    ''' Multiplies each numeric currency cell by the row's quantity, so the cell holds a line total
    ''' instead of a unit price.
    ''' </summary>
    Private Sub UpdateCurrencyPropsByQauntity()
        Dim compdata As New ComponentData
        ' Every row's Quantity cell must convert to Integer; a non-numeric value such as "NA"
        ' throws here.
        For i As Integer = 0 To partsListTable.Rows.Count - 1
            Dim qty As Integer = CType(partsListTable.Rows(i)("Quantity"), Integer)
            ' Rows with a quantity of 0 or 1 are left unchanged.
            If qty > 1 Then
                For j As Integer = 0 To partsListTable.Columns.Count - 1
                    Dim dblValue As Double
                    ' Only cells that parse as a Double in the current culture are candidates;
                    ' text cells are skipped before the currency check.
                    If Double.TryParse(partsListTable.Rows(i)(j).ToString, dblValue) Then
                        Dim sColumnName As String = partsListTable.Columns(j).ColumnName
                        ' Whether a column holds currency is decided by its column name through
                        ' ComponentData.
                        If compdata.IsPropertyCurencyType(sColumnName) Then
                            Dim newValue As String
                            ' Comma-decimal values are normalised to a dot, multiplied with the
                            ' invariant culture, and given their comma back. For example, "12,5"
                            ' with qty 3 becomes "12.5", then 37.5, then "37,5".
                            If partsListTable.Rows(i)(j).ToString.Contains(",") Then
                                partsListTable.Rows(i)(j).ToString.Contains(",")
                                newValue = partsListTable.Rows(i)(j).ToString.Replace(",", ".")
                                newValue = Double.Parse(newValue, Globalization.CultureInfo.InvariantCulture) * qty
                                newValue = newValue.Replace(".", ",")
                            Else
                                ' Dot or integer values are multiplied through late-bound
                                ' string-to-number conversion. For example, "10" with qty 2
                                ' becomes 20.
                                newValue = partsListTable.Rows(i)(j) * qty
                            End If
                            partsListTable.Rows(i)(j) = newValue
                        End If
                    End If
                Next

            End If
        Next
        ' Releases the ComponentData instance that was used for the currency lookups.
        compdata.Dispose()
        compdata = Nothing
    End Sub

    ''' <summary>
    ''' Reads every id in SelectedSymbolsId into partsListTable and writes ParentHandle XData onto
    ''' each symbol read. It returns True on every path.
    ''' </summary>
    Private Function ReadSymbols(ByVal selType As SelectionType, ByRef UserCancelled As Boolean) As Boolean
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database
        acCurDb = acDoc.Database
        ' The status label is shown and the form repainted before the loop, so the message is
        ' visible while the loop blocks the UI thread.
        lblStatus.Text = resManager.GetString("StatusPreparingPartsList")
        lblStatus.Visible = True
        Refresh()
        ' Start a transaction
        Dim acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
        ' The lock allows the writes in InsertXDataToChildEntities: the RegAppTable is opened for
        ' write and entities are upgraded to write.
        Dim docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            ' An AutoCAD runtime exception escaping the loop aborts the transaction, so no XData
            ' or regapp record from this pass is kept.
            Try
                For Each entId In SelectedSymbolsId
                    ' Each entity has its own handler, so a failure on one symbol skips only that
                    ' symbol and the loop goes on.
                    Try
                        Dim ent As Entity = acTrans.GetObject(entId, OpenMode.ForRead)

                        ' A subsystem is first read as itself with IsSubsystem True, which makes
                        ' ReadDataFromSymbol store its assembly ID in SubSystemAssembly for the
                        ' children read below.
                        If oSymbolProperty.IsValidSubSystem(ent) Then
                            Dim subsym As BlockReference = ent
                            Dim subsymhandle As String = ent.Handle.Value.ToString
                            IsSubsystem = True
                            ReadSymbol(subsym)
                            ' Top-level symbols get the literal "ModelSpace" as their parent
                            ' handle.
                            InsertXDataToChildEntities(acTrans, acDoc, ent, "ModelSpace")
                            ' Children are expanded only when the subsystem box is checked.
                            ' Otherwise the subsystem contributes only its own rows.
                            If ChkSubsystem.Checked = True Then
                                Dim blkTblRec As BlockTableRecord
                                blkTblRec = acTrans.GetObject(subsym.BlockTableRecord, OpenMode.ForRead)
                                ' Iterates the block definition of the subsystem, so the children
                                ' read are the entities of the block table record.
                                For Each objId As ObjectId In blkTblRec
                                    Dim oChildEntity As Entity
                                    oChildEntity = acTrans.GetObject(objId, OpenMode.ForRead)

                                    If oSymbolProperty.IsValidSymbol(oChildEntity) Then
                                        ' With IsSubsystem False, each child's assembly ID is
                                        ' prefixed with the subsystem's SubSystemAssembly, and
                                        ' each child's XData records the subsystem's handle.
                                        IsSubsystem = False
                                        ReadSymbol(oChildEntity)
                                        InsertXDataToChildEntities(acTrans, acDoc, oChildEntity, subsymhandle)
                                        ' Collects the ids of the children that were read into
                                        ' ChildEntites.
                                        ChildEntites.Add(oChildEntity.ObjectId)
                                    End If
                                Next
                                blkTblRec.Dispose()
                                ' Cleared after the children, so the subsystem's prefix does not
                                ' carry over to the next selected entity.
                                SubSystemAssembly = String.Empty
                            End If
                        Else
                            If oSymbolProperty.IsValidSymbol(ent) Then
                                ' A plain symbol has no enclosing subsystem, so any prefix left
                                ' from an earlier subsystem is cleared first.
                                SubSystemAssembly = ""
                                IsSubsystem = False
                                ReadSymbol(ent)
                                InsertXDataToChildEntities(acTrans, acDoc, ent, "ModelSpace")
                            End If
                        End If
                    Catch ex As System.Exception
                    End Try
                Next
                ' Commit persists the XData and any new RegAppTableRecord written during the loop.
                acTrans.Commit()

            Catch ex As Exception
                acTrans.Abort()
            End Try
        Finally
            ' The transaction is disposed before the lock is released, on both the success and the
            ' abort path.
            acTrans.Dispose()
            docLock.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes one XData entry under the application name "ParentHandle" whose string value is
    ''' ParentHandle, either a handle or "ModelSpace".
    ''' </summary>
    Private Sub InsertXDataToChildEntities(ByVal acTrans As Transaction, ByVal acDoc As Document, ByVal oChildEntity As Entity, ByVal ParentHandle As String)
        Using oResBuf As New ResultBuffer
        ' The first entry of the buffer must be the registered application name. The value that
        ' follows is the string stored for that application.
        oResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "ParentHandle"))
        oResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, ParentHandle))
        Dim acRegAppTbl As RegAppTable
        ' ObjectId.GetObject opens the table through the top transaction, which is the acTrans
        ' passed in.
        acRegAppTbl = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
        ' Registers "ParentHandle" only once per drawing. XData that uses an unregistered
        ' application name is rejected by AutoCAD.
        If acRegAppTbl.Has(oResBuf.AsArray(0).Value) = False Then
            Dim oRagAppNewentry As New RegAppTableRecord
            oRagAppNewentry.Name = CType(oResBuf.AsArray(0).Value, String)
            acRegAppTbl.Add(oRagAppNewentry)
            acTrans.AddNewlyCreatedDBObject(oRagAppNewentry, True)
        End If
        ' The entity was opened ForRead by the caller, so it must be upgraded before its XData is
        ' assigned.
        oChildEntity.UpgradeOpen()
        oChildEntity.XData = oResBuf
        End Using
    End Sub

    ''' <summary>
    ''' Chooses the component type and the two flags for ReadDataFromSymbol: whether to write the
    ''' symbol's own row and whether to write its accessory rows.
    ''' </summary>
    Private Sub ReadSymbol(ByVal shpObj As Entity)
        Dim compType As String

        ' Ports never produce a component row; they contribute accessory rows only, and only when
        ' accessories are included.
        If oSymbolProperty.IsPortSymbol(shpObj) Then
            compType = "PORT"
            If IncludeCompAccessories Then
                ReadDataFromSymbol(shpObj, compType, False, True)
            End If
        ElseIf oSymbolProperty.IsEnvelope(shpObj) Then
            compType = "ENVELOPE"
            ' Envelopes not in the parts list can still contribute accessory rows if their
            ' accessories are flagged for inclusion.
            If oSymbolProperty.IsIncludedinPartList(shpObj) Then
                If IncludeComponents And IncludeCompAccessories Then
                    ReadDataFromSymbol(shpObj, compType, True, True)
                ElseIf IncludeComponents Then
                    ReadDataFromSymbol(shpObj, compType, True, False)
                ElseIf IncludeCompAccessories Then
                    ReadDataFromSymbol(shpObj, compType, False, True)
                End If
            Else
                ' An envelope that is not in the parts list produces only accessory rows, and only
                ' when its accessories are separately flagged for the list.
                If IncludeCompAccessories Then
                    If oSymbolProperty.IsAccessoryIncludedinPartList(shpObj) Then
                        ReadDataFromSymbol(shpObj, compType, False, True)
                    End If
                End If
            End If
        Else
            ' With the hoses box unchecked, hoses are split off and may only contribute accessory
            ' rows. With it checked, hoses take the general component path further down.
            If Not ChkHoses.Checked Then
                ' Non-hose components follow the full rule. A symbol that is in the parts list
                ' yields its component row and/or accessory rows per the Include flags. A symbol
                ' that is not in the list yields only flagged accessories, and symbols flagged as
                ' non-components yield nothing.
                If Not oSymbolProperty.IsHose(shpObj) Then
                    compType = "COMPONENT"
                    If oSymbolProperty.IsIncludedinPartList(shpObj) And Not oSymbolProperty.IsNoneComponentSymbol(shpObj) Then
                        If IncludeComponents And IncludeCompAccessories Then
                            ReadDataFromSymbol(shpObj, compType, True, True)
                        ElseIf IncludeComponents Then
                            ReadDataFromSymbol(shpObj, compType, True, False)
                        ElseIf IncludeCompAccessories Then
                            ReadDataFromSymbol(shpObj, compType, False, True)
                        End If
                    ElseIf Not oSymbolProperty.IsIncludedinPartList(shpObj) And Not oSymbolProperty.IsNoneComponentSymbol(shpObj) Then
                        If IncludeCompAccessories Then
                            If oSymbolProperty.IsAccessoryIncludedinPartList(shpObj) Then
                                ReadDataFromSymbol(shpObj, compType, False, True)
                            End If
                        End If
                    End If
                Else
                    ' A hose gets no component row here, even when IncludeComponents is set.
                    compType = "COMPONENT"
                    If oSymbolProperty.IsIncludedinPartList(shpObj) And Not oSymbolProperty.IsNoneComponentSymbol(shpObj) Then
                        If IncludeCompAccessories Then
                            ReadDataFromSymbol(shpObj, compType, False, True)
                        End If
                    End If
                End If
            Else
                ' Same rules as for non-hose components, now applied to hoses as well.
                compType = "COMPONENT"
                If oSymbolProperty.IsIncludedinPartList(shpObj) And Not oSymbolProperty.IsNoneComponentSymbol(shpObj) Then
                    If IncludeComponents And IncludeCompAccessories Then
                        ReadDataFromSymbol(shpObj, compType, True, True)
                    ElseIf IncludeComponents Then
                        ReadDataFromSymbol(shpObj, compType, True, False)
                    ElseIf IncludeCompAccessories Then
                        ReadDataFromSymbol(shpObj, compType, False, True)
                    End If
                Else
                    If Not oSymbolProperty.IsIncludedinPartList(shpObj) And Not oSymbolProperty.IsNoneComponentSymbol(shpObj) Then
                        If IncludeCompAccessories Then
                            If oSymbolProperty.IsAccessoryIncludedinPartList(shpObj) Then
                                ReadDataFromSymbol(shpObj, compType, False, True)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends one row for the symbol and/or one row per accessory to partsListTable. If the symbol
    ''' cannot be resolved, it appends nothing.
    ''' </summary>
    Private Sub ReadDataFromSymbol(ByVal Symbol As Entity, ByVal compType As String, ByVal isReadComponent As Boolean, ByVal isReadAcce As Boolean)
        Dim compdata As Object = Nothing
        Dim assemblyId As String
        Dim subassemblyid As String

        ' The object created here is replaced by the lookup below, which returns Nothing when the
        ' handle is unknown.
        If compType = "COMPONENT" Then
            compdata = New HyDrawSystem.Component
        ElseIf compType = "ENVELOPE" Then
            compdata = New HyDrawSystem.Envelope
        ElseIf compType = "PORT" Then
            compdata = New HyDrawSystem.Port
        ElseIf compType = "CONNECTION" Then
            compdata = New HyDrawSystem.Connection
        End If
        Try
            Dim ActiveHydrawSystem As HyDrawSystem.HyDSystem = HyDrawObjectsManager.ActiveHydrawSystem
            ' Symbols are looked up in the active HyDraw system by their handle as a decimal
            ' string.
            compdata = ActiveHydrawSystem.GetItembyID(Symbol.Handle.Value.ToString)
            'if symbol not found in devicemanager compdata is nothing
            If compdata Is Nothing Then
                If compType = "COMPONENT" Then
                    compdata = New HyDrawSystem.Component
                ElseIf compType = "ENVELOPE" Then
                    compdata = New HyDrawSystem.Envelope
                ElseIf compType = "PORT" Then
                    compdata = New HyDrawSystem.Port
                ElseIf compType = "CONNECTION" Then
                    compdata = New HyDrawSystem.Connection
                End If
                ' A symbol unknown to the system gets a fresh object of its type, filled from the
                ' drawing entity itself.
                oSymbolProperty.ReadData(Symbol, compdata)
            End If
        Catch ex As Exception
            ' An AutoCAD runtime exception during lookup or read skips this symbol entirely.
            Return
        End Try

        ' The separator joins the assembly prefix, the assembly ID and the item ID, and it is
        ' chosen by the ItemIDSeparator setting.
        Dim sepStr As String = "."
        If oSettings.ItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then
            sepStr = "-"
        End If

        ' A symbol without an AssemblyID keeps an empty assemblyId, even inside a subsystem.
        assemblyId = String.Empty
        If Not compdata.Symbol.AssemblyID Is Nothing Then
            ' A child of a subsystem gets the subsystem prefix first. For example, prefix "A1"
            ' with child assembly "B" gives "A1.B", and an empty child assembly gives just "A1".
            If Not IsSubsystem And SubSystemAssembly <> "" Then
                subassemblyid = compdata.Symbol.AssemblyID.Value
                If subassemblyid = "" Then
                    assemblyId = SubSystemAssembly
                Else
                    assemblyId = SubSystemAssembly & sepStr & subassemblyid
                End If
            Else
                assemblyId = compdata.Symbol.AssemblyID.Value
            End If
        End If

        ' When the subsystem itself is read, its assembly ID becomes the prefix for its children.
        If IsSubsystem Then
            SubSystemAssembly = assemblyId
        End If

        ' ItemID columns get the assembly path in front of the item ID, for example "A1.B.3".
        ' Other columns are filled from ModelData first, then DesignData. A column found in
        ' neither is left unset.
        If isReadComponent Then
            Dim row As DataRow
            row = partsListTable.NewRow
            For index As Integer = 0 To partsListTable.Columns.Count - 1
                If (partsListTable.Columns(index).ColumnName.Contains("ItemID")) Then
                    If assemblyId = String.Empty Then
                        row(index) = compdata.Symbol.ItemID.Value
                    Else
                        row(index) = assemblyId & sepStr & compdata.Symbol.ItemID.Value
                    End If
                ElseIf compdata.ModelData.PropertyExists(partsListTable.Columns(index).ColumnName) Then
                    ' If the property's Value is Nothing, ToString throws, and the raw value is
                    ' read by name instead.
                    Try
                        row(index) = compdata.ModelData.Item(partsListTable.Columns(index).ColumnName).Value.ToString
                    Catch ex As NullReferenceException
                        Dim newValue As Object = compdata.ModelData.GetPropertyByName(partsListTable.Columns(index).ColumnName)
                        row(index) = newValue.Value
                    End Try
                ElseIf compdata.DesignData.PropertyExists(partsListTable.Columns(index).ColumnName) Then
                    ' Any failure reading a design property leaves the cell as an empty string.
                    Try
                        row(index) = compdata.DesignData.Item(partsListTable.Columns(index).ColumnName).Value
                    Catch
                        row(index) = String.Empty
                    End Try
                End If
            Next
            ' Each row starts with quantity "1", and UpdateCurrencyPropsByQauntity later
            ' multiplies currency cells by this quantity.
            If isQuantityIncluded Then row("Quantity") = "1"
            ' The Name column holds a per-row key built from the symbol handle, such as
            ' "Key1A2_Comp" for the component row.
            row("Name") = "Key" & Symbol.Handle.Value.ToString & "_Comp"
            ' ComponentType and AssemblyID are added to the table the first time any row needs
            ' them.
            If Not partsListTable.Columns.Contains("ComponentType") Then
                partsListTable.Columns.Add("ComponentType")
            End If
            row("ComponentType") = oSymbolProperty.GetComponentType(Symbol)

            If Not partsListTable.Columns.Contains("AssemblyID") Then
                partsListTable.Columns.Add("AssemblyID")
            End If

            ' The stored AssemblyID keeps a trailing separator, for example "A1.B.", and is empty
            ' when there is no assembly.
            If assemblyId <> String.Empty Then
                row("AssemblyID") = assemblyId & sepStr
            Else
                row("AssemblyID") = String.Empty
            End If
            partsListTable.Rows.Add(row)
        End If

        ' Accessory rows use the same assembly prefix as their owner symbol but read only
        ' ModelData. Columns the accessory lacks are set to an empty string.
        If isReadAcce Then
            Dim accessories As HyDrawSystem.Accessories = compdata.Accessories
            Dim acce As HyDrawSystem.Accessory

            ' The loop index is part of each accessory row's key, so accessories of one symbol get
            ' distinct keys.
            For accidx As Integer = 0 To accessories.Count - 1
                acce = accessories(accidx)
                Dim row As DataRow
                row = partsListTable.NewRow
                For index As Integer = 0 To partsListTable.Columns.Count - 1
                    If (partsListTable.Columns(index).ColumnName.Contains("ItemID")) Then
                        If assemblyId = String.Empty Then
                            row(index) = acce.ItemID.Value
                        Else
                            row(index) = assemblyId & sepStr & acce.ItemID.Value
                        End If
                    ElseIf acce.ModelData.PropertyExists(partsListTable.Columns(index).ColumnName) Then
                        Try
                            row(index) = acce.ModelData.Item(partsListTable.Columns(index).ColumnName).Value.ToString
                        Catch ex As NullReferenceException
                            Dim newValue As HyDrawSystem.PropertySpec = acce.ModelData.GetPropertyByName(partsListTable.Columns(index).ColumnName)
                            row(index) = newValue.Value
                        End Try
                    Else
                        row(index) = String.Empty
                    End If
                Next
                If isQuantityIncluded Then row("Quantity") = "1"
                ' Accessory keys end in "_AccessoryID" plus the accessory's index, for example
                ' "Key1A2_AccessoryID0".
                row("Name") = "Key" & Symbol.Handle.Value.ToString & "_AccessoryID" & CType(accidx, String)
                If Not partsListTable.Columns.Contains("ComponentType") Then
                    partsListTable.Columns.Add("ComponentType")
                End If
                row("ComponentType") = acce.ComponentType
                If Not partsListTable.Columns.Contains("AssemblyID") Then
                    partsListTable.Columns.Add("AssemblyID")
                End If
                ' The AssemblyID rule matches the component row: the prefix plus a trailing
                ' separator, or an empty string.
                If assemblyId <> String.Empty Then
                    row("AssemblyID") = assemblyId & sepStr
                Else
                    row("AssemblyID") = String.Empty
                End If
                partsListTable.Rows.Add(row)
            Next
        End If

    End Sub

End Class
