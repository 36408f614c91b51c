' Keeps the HyDraw parts-list tables in the active drawing in step with the component symbols they
' list. UpdatePartListTableForComps selects every entity that carries the VESTHyDrawPartsList
' XData application. For each Table among them, it walks the rows and reads the component handles
' stored in each row's custom data. For components in the given collection, it rewrites the cells
' whose columns map to model, design or item-ID properties. All edits run inside one transaction
' under a document lock, and a changed table has its rows flagged and its XData rewritten before
' the single commit.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.Windows
Imports HyDrawSystem.PropertySpec
Imports RenneRo.LocalizationSystem
Imports Software.HyDrawCMD




Partial Public Class HyDrawObjectsManager
    Implements IExtensionApplication

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Spremeni parts liste za komponente
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Shared Sub UpdatePartListTableForComps(ByVal oSymbolCol As ObjectIdCollection, ByVal drgSettings As HyDrawCAD2021_Utility.Settings, ByVal SymbolProp As HyDrawCAD_InsertSymbol.SymbolProperty)
        Dim oDoc As Document
        Dim ed As Editor
        Dim db As Database
        Dim mDBTrans As Transaction
        Dim prop As HyDrawSystem.PropertySpec
        Dim Qty As Integer
        Dim d As Integer

        oDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        db = oDoc.Database
        ed = oDoc.Editor
        ' oSym is built once for the active document and passed to GetCompObject for every row
        ' token, so one instance serves all tables in the pass.
        Dim oSym As New HyDrawCAD_InsertSymbol.SymbolProperty(oDoc)

        Dim oSSetPres As SelectionSet
        Dim oSSPromptResult As PromptSelectionResult
        Dim oObjectIds() As ObjectId
        Dim oSelectionFilter As SelectionFilter
        Dim i, j, k As Integer
        Dim acCurDb As Autodesk.AutoCAD.DatabaseServices.Database
        Dim fnd As Boolean = False
        Dim values(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ' The filter matches only on the XData application name, so the selection can hold any
        ' entity type. The Table check below drops the rest.
        values.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList"), 0)
        oSelectionFilter = New SelectionFilter(values)
        oSSPromptResult = oDoc.Editor.SelectAll(oSelectionFilter)
        oSSetPres = oSSPromptResult.Value
        ' Work starts only for an OK status with a non-null set. When no entity carries the
        ' application, nothing is opened or locked.
        If oSSPromptResult.Status = PromptStatus.OK Then
            oSSetPres = oSSPromptResult.Value
            If Not oSSetPres Is Nothing Then
                acCurDb = oDoc.Database
                ' One transaction covers every table. Any exception that escapes the inner Try
                ' blocks lands in the outer Catch and aborts the edits to all tables together.
                mDBTrans = acCurDb.TransactionManager.StartTransaction
                Dim lock As DocumentLock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try
                    oObjectIds = oSSetPres.GetObjectIds

                    For Each oObjectId As ObjectId In oObjectIds
                        Dim acMObj As Autodesk.AutoCAD.DatabaseServices.Entity = mDBTrans.GetObject(oObjectId, OpenMode.ForRead)

                        If TypeOf (acMObj) Is Autodesk.AutoCAD.DatabaseServices.Table Then
                            Dim oTable As Autodesk.AutoCAD.DatabaseServices.Table = acMObj
                            ' Entities are opened for read and upgraded to write only once they
                            ' are known to be tables, because rows are then edited in place.
                            oTable.UpgradeOpen()
                            Dim TableChanged As Boolean = False
                            For j = 0 To oTable.Rows.Count - 1
                                fnd = False
                                Dim myString As String = ""
                                Try
                                    ' If reading Handle fails, the empty Catch leaves myString
                                    ' empty, so the next check skips the row.
                                    myString = oTable.Rows(j).GetCustomData("Handle")
                                Catch

                                End Try

                                ' The check is case-insensitive. Rows naming neither a component
                                ' nor an accessory are skipped, and rows containing SYS are
                                ' skipped next, so only component and accessory rows reach the
                                ' update.
                                If myString = "" OrElse Not (myString.ToUpper.Contains("COMP") Or myString.ToUpper.Contains("ACCESSORYID")) Then Continue For
                                If Not myString.ToUpperInvariant.Contains("SYS") Then
                                    ' Stripping _COMP and KEY (compared as text, so in any case)
                                    ' leaves one semicolon-separated token per listed object. For
                                    ' example, 12_COMP;34_COMP becomes the tokens 12 and 34.
                                    myString = Replace(myString, "_COMP", "", Compare:=CompareMethod.Text)
                                    myString = Replace(myString, "KEY", "", Compare:=CompareMethod.Text)
                                    Dim oArray() = myString.Split(New Char() {";"c}).ToArray
                                    For Each itm As String In oArray
                                        Dim TextAccessoryId As String = ""
                                        fnd = False
                                        Try
                                            If itm.ToUpper.Contains("ACCESSORYID") Then
                                                ' fnd is reset for every token, so only this token
                                                ' is handled as an accessory.
                                                fnd = True
                                                ' Part 0 of an accessory token is used as the
                                                ' component handle and part 1 as the key into that
                                                ' component's Accessories; further parts are
                                                ' ignored. With no part 1, the exception is
                                                ' swallowed after fnd and itm are already set, and
                                                ' TextAccessoryId stays empty.
                                                Dim oArray1() = itm.Split(New Char() {"_"c}).ToArray
                                                itm = oArray1(0)
                                                TextAccessoryId = oArray1(1)
                                            End If
                                        Catch ex As System.Exception

                                        End Try

                                        Dim oSym1 As Object = Nothing
                                        ' The token is turned into a Handle and resolved in the
                                        ' ActiveDWGDocument database without creating a new id.
                                        ' The component object is fetched for every token,
                                        ' including tokens outside oSymbolCol.
                                        Dim oCompId As ObjectId = ActiveDWGDocument.Database.GetObjectId(False, New Handle(itm), 0)
                                        oSym1 = GetCompObject(oCompId, oSym)
                                        ' Only components in oSymbolCol are updated; rows for
                                        ' other components keep their contents.
                                        If oSymbolCol.Contains(oCompId) Then
                                            ' Columns are handled left to right, so numerical
                                            ' columns before the quantity column are scaled by
                                            ' this value and those after it by the cell's
                                            ' quantity.
                                            Qty = RowQuantity(oTable, j)
                                            ' The table-level flag is saved here and OR-ed back
                                            ' after the column loop, so earlier rows still count
                                            ' toward rewriting the table's XData.
                                            Dim TableChangedBefore As Boolean = TableChanged
                                            TableChanged = False
                                            For n As Integer = 0 To oTable.Columns.Count - 1
                                                Dim ColumnName As String = ""
                                                Try
                                                    ColumnName = oTable.Columns(n).GetCustomData("ColumnName")
                                                Catch ex As Exception

                                                End Try
                                                ' Columns without a ColumnName tag are bound to no
                                                ' property and are never touched.
                                                If ColumnName = "" Then Continue For
                                                If fnd Then
                                                    Dim oCompAcces As HyDrawSystem.Accessory
                                                    ' Accessory rows take their properties from the
                                                    ' accessory, not the component. oSym1 is an Object,
                                                    ' so these member calls are resolved at run time.
                                                    oCompAcces = oSym1.Accessories(TextAccessoryId)
                                                    If oCompAcces.ModelData.PropertyExists(ColumnName) Then
                                                        prop = oCompAcces.ModelData(ColumnName)
                                                    ElseIf ColumnName.ToUpperInvariant.Equals("ITEMID") Then
                                                        prop = oCompAcces.ItemID
                                                    Else
                                                        ' Qty is read for the row before its columns are
                                                        ' processed, and is read again here when the quantity
                                                        ' column is reached.
                                                        If (ColumnName.ToUpperInvariant = "QTY" Or ColumnName.ToUpperInvariant = "QUANTITY") Then
                                                            Qty = oTable.Cells(j, n).Value
                                                        End If
                                                        Continue For
                                                    End If
                                                Else
                                                    ' For components, ModelData wins over DesignData
                                                    ' when both hold the column name. ITEMID falls back
                                                    ' to the symbol's item ID, and any other column is
                                                    ' skipped after the quantity check.
                                                    If oSym1.ModelData.PropertyExists(ColumnName) = True Then
                                                        prop = oSym1.ModelData.Item(ColumnName)
                                                    ElseIf oSym1.DesignData.PropertyExists(ColumnName) = True Then
                                                        prop = oSym1.DesignData.Item(ColumnName)
                                                    ElseIf ColumnName.ToUpperInvariant.Equals("ITEMID") Then
                                                        prop = oSym1.Symbol.ItemID
                                                    Else
                                                        If (ColumnName.ToUpperInvariant = "QTY" Or ColumnName.ToUpperInvariant = "QUANTITY") Then
                                                            Qty = oTable.Cells(j, n).Value
                                                        End If
                                                        Continue For
                                                    End If
                                                End If
                                                ' Item-ID handling acts only on an ITEMID column. A
                                                ' property named ASSEMBLYID or ITEMID arriving under
                                                ' another column is ignored, and the generic value
                                                ' comparison below is skipped for it.
                                                If prop.InternalName.ToUpperInvariant = "ASSEMBLYID" Or prop.InternalName.ToUpperInvariant = "ITEMID" Then
                                                    If ColumnName.ToUpperInvariant = "ITEMID" Then
                                                        Dim itemIDSeparator As String
                                                        itemIDSeparator = "."
                                                        ' The separator between the assembly and item parts
                                                        ' is a dot, unless the ComponentItemIDSeparator
                                                        ' setting is 2, which selects a hyphen.
                                                        If drgSettings.ComponentItemIDSeparator = 2 Then
                                                            itemIDSeparator = "-"
                                                        End If
                                                        Dim TextAssemblyID As String
                                                        Try
                                                            ' The assembly part is the cell text before the
                                                            ' first separator. With no separator, IndexOf gives
                                                            ' -1, Remove throws, and the assembly part is empty.
                                                            ' So A1.5 gives A1, and 5 gives an empty string.
                                                            TextAssemblyID = oTable.Cells(j, n).Value.ToString.Remove(oTable.Cells(j, n).Value.ToString.IndexOf(itemIDSeparator))
                                                        Catch
                                                            TextAssemblyID = String.Empty
                                                        End Try
                                                        Dim TextItemID As String
                                                        If TextAssemblyID <> String.Empty Then
                                                            ' Replace removes every occurrence of the assembly
                                                            ' part plus separator, so A1.5 yields the item part
                                                            ' 5.
                                                            TextItemID = (oTable.Cells(j, n).Value.ToString.Replace(TextAssemblyID + itemIDSeparator, ""))
                                                        Else
                                                            TextItemID = oTable.Cells(j, n).Value
                                                        End If
                                                        If prop.InternalName.ToUpperInvariant = "ASSEMBLYID" Then
                                                            ' The comparison is case-insensitive. A non-empty
                                                            ' property value is put in front of the existing
                                                            ' item part: property B2 over cell A1.5 gives B2.5.
                                                            ' An empty property value over a cell with assembly
                                                            ' A1 drops the prefix and writes 5.
                                                            If (TextAssemblyID.ToUpperInvariant <> prop.Value.ToUpperInvariant) And (prop.Value <> "") Then
                                                                SetCustomData(oTable, j, n, "ITEMID", prop.Value + itemIDSeparator + TextItemID, prop.Datatype)
                                                            ElseIf TextAssemblyID.ToUpperInvariant <> prop.Value.ToUpperInvariant Then
                                                                SetCustomData(oTable, j, n, "ITEMID", TextItemID, prop.Datatype)
                                                            End If
                                                        ElseIf prop.InternalName.ToUpperInvariant = "ITEMID" Then
                                                            ' d holds the quantity from the first QTY or
                                                            ' QUANTITY column and decides below whether only one
                                                            ' segment of the property's item ID is kept.
                                                            d = 0
                                                            For n2 As Integer = 0 To oTable.Columns.Count - 1
                                                                Dim flag1 As Boolean
                                                                flag1 = True
                                                                Try
                                                                    Dim ColumnName1 As String
                                                                    ColumnName1 = oTable.Columns(n2).GetCustomData("ColumnName")
                                                                    If ColumnName1.ToUpperInvariant = "QTY" Or ColumnName1.ToUpperInvariant = "QUANTITY" Then
                                                                        ' d is reset per row. If the quantity is missing
                                                                        ' or not an integer, the exception is swallowed and
                                                                        ' d stays 0.
                                                                        d = Integer.Parse(oTable.Cells(j, n2).Value)
                                                                        Exit For
                                                                    End If
                                                                Catch ex As Exception
                                                                    flag1 = False
                                                                End Try
                                                            Next
                                                            Dim CompAssemblyID As String
                                                            ' The component's own assembly ID decides whether a
                                                            ' leading segment of the property value is skipped
                                                            ' before the item part is taken.
                                                            CompAssemblyID = SymbolProp.GetAssemblyID(oCompId)
                                                            ' With a quantity above 1, only one segment of the
                                                            ' property value is kept. With an assembly ID, the
                                                            ' text after the first separator is cut at the next
                                                            ' one: A1.5.2 with a dot gives 5. Without one, the
                                                            ' value is cut at its first separator: 5.2 gives 5.
                                                            ' With no separator, the whole value is used, since
                                                            ' IndexOf's -1 plus 1 starts Substring at 0 and
                                                            ' Remove throws into the fallback.
                                                            If d > 1 Then
                                                                Dim itemID As String
                                                                If CompAssemblyID <> "" Then
                                                                    Dim TextItemID1 As String
                                                                    TextItemID1 = prop.Value.ToString.Substring(prop.Value.ToString.IndexOf(itemIDSeparator) + 1)
                                                                    Try
                                                                        itemID = TextItemID1.ToString.Remove(TextItemID1.IndexOf(itemIDSeparator))
                                                                    Catch
                                                                        itemID = TextItemID1.ToString
                                                                    End Try
                                                                Else
                                                                    Try
                                                                        itemID = prop.Value.ToString.Remove(prop.Value.ToString.IndexOf(itemIDSeparator))
                                                                    Catch
                                                                        itemID = prop.Value.ToString
                                                                    End Try
                                                                End If
                                                                ' The first test compares the cell's item part with
                                                                ' the full property value. When the cell has an
                                                                ' assembly part, it keeps that part and writes the
                                                                ' trimmed segment after it. Otherwise the trimmed
                                                                ' segment alone is written, and only if it differs.
                                                                If (TextItemID.ToUpperInvariant <> prop.Value.ToUpperInvariant) And (TextAssemblyID <> "") Then
                                                                    SetCustomData(oTable, j, n, "ITEMID", TextAssemblyID + itemIDSeparator + itemID, prop.Datatype)
                                                                ElseIf TextItemID.ToUpperInvariant <> itemID.ToUpperInvariant Then
                                                                    SetCustomData(oTable, j, n, "ITEMID", itemID, prop.Datatype)
                                                                End If
                                                            Else
                                                                ' With a quantity of 0 or 1, the full property value
                                                                ' is used as the item part. The cell's assembly
                                                                ' prefix is kept only when the component has an
                                                                ' assembly ID and the cell shows one.
                                                                If CompAssemblyID <> "" Then
                                                                    If (TextItemID.ToUpperInvariant <> prop.Value.ToUpperInvariant) And (TextAssemblyID <> "") Then
                                                                        SetCustomData(oTable, j, n, "ITEMID", TextAssemblyID + itemIDSeparator + prop.Value, prop.Datatype)
                                                                    ElseIf TextItemID.ToUpperInvariant <> prop.Value.ToUpperInvariant Then
                                                                        SetCustomData(oTable, j, n, "ITEMID", prop.Value, prop.Datatype)
                                                                    End If
                                                                Else
                                                                    If TextItemID.ToUpperInvariant <> prop.Value.ToUpperInvariant Then
                                                                        SetCustomData(oTable, j, n, "ITEMID", prop.Value, prop.Datatype)
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        ' This is set whenever an ITEMID column was handled,
                                                        ' whether or not any SetCustomData call ran.
                                                        TableChanged = True
                                                    End If
                                                Else
                                                    ' Other properties are written only to the column
                                                    ' whose name equals their internal name, compared
                                                    ' case-insensitively.
                                                    If prop.InternalName.ToUpperInvariant = ColumnName.ToUpperInvariant Then
                                                        Dim search As String = ""
                                                        Dim PropValue As String
                                                        ' A null cell value is replaced by an empty string
                                                        ' so the upper-casing comparisons below never act on
                                                        ' Nothing.
                                                        If oTable.Cells(j, n).Value Is Nothing Then
                                                            oTable.Cells(j, n).Value = ""
                                                        End If
                                                        PropValue = prop.Value
                                                        ' Numerical values are multiplied by the row
                                                        ' quantity before comparison: 2.5 with Qty 4 gives
                                                        ' 10. Blank values stay blank, and a non-numeric
                                                        ' value makes CDbl throw into the outer Catch.
                                                        If prop.Datatype = HyDrawSystem.PropertySpec.EnumDataType.Numerical Then
                                                            If prop.Value.Trim <> "" Then
                                                                PropValue = CDbl(prop.Value) * Qty
                                                            End If
                                                        End If
                                                        Dim notfound As Boolean = False

                                                        ' A property whose display name has a {unit} part
                                                        ' also matches cell text with that unit in
                                                        ' parentheses: value 10 and name Weight {kg} give 10
                                                        ' (kg). LastIndexOf picks the last brace group.
                                                        If prop.Name.Contains("{") Then
                                                            search = PropValue & " " & prop.Name.Remove(0, prop.Name.LastIndexOf("{"))
                                                            search = search.Replace("{", "(")
                                                            search = search.Replace("}", ")")
                                                        Else
                                                            search = PropValue
                                                        End If

                                                        ' When the cell shows neither the scaled value nor
                                                        ' the value with its unit, the raw property value
                                                        ' and its datatype go to SetCustomData and the
                                                        ' column is done. notfound is set when the displayed
                                                        ' text already matches.
                                                        If oTable.Cells(j, n).Value.ToUpperInvariant <> PropValue.ToUpperInvariant Then
                                                            If oTable.Cells(j, n).Value.ToUpperInvariant <> search.ToUpperInvariant Then
                                                                SetCustomData(oTable, j, n, prop.InternalName.ToUpperInvariant, prop.Value, prop.Datatype)
                                                                TableChanged = True
                                                                Continue For
                                                            Else
                                                                notfound = True
                                                            End If
                                                        Else
                                                            notfound = True
                                                        End If
                                                        ' For a matching display, the stored custom data is
                                                        ' still checked. If it differs from the raw property
                                                        ' value, it is updated together with DATATYPE, and
                                                        ' the content colour is reset to the ACI index in
                                                        ' the cell's CellColor entry. Any failure here is
                                                        ' swallowed and the column counts as unchanged.
                                                        If notfound Then
                                                            Dim Value1 As String = ""
                                                            Try
                                                                Value1 = oTable.Cells(j, n).GetCustomData(prop.InternalName.ToUpperInvariant)
                                                                If Value1.ToUpperInvariant <> prop.Value.ToUpperInvariant Then
                                                                    oTable.Cells(j, n).SetCustomData(prop.InternalName.ToUpperInvariant, prop.Value)
                                                                    oTable.Cells(j, n).SetCustomData("DATATYPE", prop.Datatype)
                                                                    Dim tcell As Autodesk.AutoCAD.DatabaseServices.CellContent
                                                                    tcell = oTable.Cells(j, n).Contents.Item(0)
                                                                    Dim CellColor As Integer = oTable.Cells(j, n).GetCustomData("CellColor")
                                                                    oTable.Cells(j, n).ContentColor = Color.FromColorIndex(ColorMethod.ByAci, CellColor)
                                                                    TableChanged = True
                                                                    Continue For
                                                                End If
                                                            Catch ex As Exception

                                                            End Try
                                                        End If
                                                    End If

                                                End If

                                            Next
                                            If TableChanged Then
                                                ' TableChanged is cleared before each linked row's
                                                ' columns, so only rows with a change are flagged
                                                ' IsChanged.
                                                oTable.Rows(j).SetCustomData("IsChanged", "True")
                                            End If
                                            TableChanged = TableChanged Or TableChangedBefore

                                        End If
                                    Next

                                End If
                            Next
                            ' A changed table has the application registered and its
                            ' VESTHyDrawPartsList XData replaced by the name and a single real
                            ' 0.0, so it still matches the selection filter on later passes.
                            If TableChanged Then
                                RegisterXDataApp(oDoc, mDBTrans, "VESTHyDrawPartsList")
                                Dim rb As ResultBuffer = New ResultBuffer
                                rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList"))
                                rb.Add(New TypedValue(DxfCode.ExtendedDataReal, 0.0))
                                oTable.XData = rb
                            End If
                        End If
                    Next
                    ' Commit runs only after every table is processed. Finally disposes the
                    ' transaction and then releases the lock, whatever the outcome.
                    mDBTrans.Commit()
                Catch ex As System.Exception
                    mDBTrans.Abort()
                Finally
                    mDBTrans.Dispose()
                    lock.Dispose()

                End Try

            End If
        End If


    End Sub

End Class
