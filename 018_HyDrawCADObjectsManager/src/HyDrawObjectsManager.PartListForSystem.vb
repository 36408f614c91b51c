' Refreshes parts-list tables in the active drawing from the accessory data of the active HyDraw
' system. UpdatePartListTableForSystem selects every entity carrying XData for the parts-list
' application and, for each table among them, reads each row's "Handle" custom data to find system
' accessories. It also reads each column's "ColumnName" custom data to pick the matching accessory
' property. Numerical values are scaled by the row quantity from RowQuantity. Differing cells are
' rewritten through SetCustomData, the row and table are flagged, and all tables are updated under
' one document lock and one transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Customization
Imports Autodesk.AutoCAD.Runtime
Imports cadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Windows.Data
Imports HyDrawSystem
Imports HyDrawCAD2021_Utility
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Colors
Imports HyDrawCAD_InsertSymbol
Imports RenneRo

Partial Public Class HyDrawObjectsManager
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication

#Region "Misc Sub & Function"

    ''' <summary>
    ''' The row's quantity, from the column named QTY or QUANTITY; 0 in a table without one.
    ''' </summary>
    Private Shared Function RowQuantity(ByVal oTable As Table, ByVal row As Integer) As Integer
        ' Only the first column whose name is QTY or QUANTITY, case-insensitively, is used.
        For col As Integer = 0 To oTable.Columns.Count - 1
            Dim ColumnName As String = ""
            Try
                ' A column without "ColumnName" custom data throws here; the catch leaves the name
                ' empty, so that column is never taken as the quantity column.
                ColumnName = oTable.Columns(col).GetCustomData("ColumnName")
            Catch ex As System.Exception
            End Try
            If ColumnName.ToUpperInvariant = "QTY" Or ColumnName.ToUpperInvariant = "QUANTITY" Then
                ' CInt throws on a non-numeric cell, and the exception goes to the caller.
                Return CInt(oTable.Cells(row, col).Value)
            End If
        Next
        ' With no quantity column, every numerical property in the caller scales to zero, for
        ' example 2.5 times 0 gives "0".
        Return 0
    End Function

#Region "Common Function"

#Region "System Management"

#Region "SYSTEMS LIST"

    Private Shared Sub UpdatePartListTableForSystem(ByVal drgSettings As HyDrawCAD2021_Utility.Settings, ByVal SymbolProp As SymbolProperty)
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim selfilter As SelectionFilter
        Dim selset As SelectionSet
        Dim selRes As PromptSelectionResult
        Dim mtchValue(0) As TypedValue

        With mtchValue
            ' Filtering on the application name matches only entities that have XData registered
            ' under "VESTHyDrawPartsList".
            .SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList"), 0)
        End With
        selfilter = New SelectionFilter(mtchValue)

        selRes = doc.Editor.SelectAll(selfilter)
        selset = selRes.Value

        Dim ObjIDs() As ObjectId
        Dim objId As ObjectId
        Dim ent As Entity
        Dim IsChanged As Boolean
        Dim PartsQty As Integer
        ' When nothing matches, the status is not OK and the method returns without starting a
        ' transaction or locking the document.
        If selRes.Status = PromptStatus.OK Then
            selset = selRes.Value
            If (Not selset Is Nothing) Then
                '----- Initial Transactions
                Dim tr = doc.Database.TransactionManager.StartTransaction()
                ' The lock is taken after the transaction starts and released after it is disposed
                ' in the Finally block.
                Dim docLock As DocumentLock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try

                    ObjIDs = selset.GetObjectIds
                    For Each objId In ObjIDs
                        ent = tr.GetObject(objId, OpenMode.ForRead)
                        If TypeOf ent Is Table Then
                            Dim PartList As String
                            Dim aTable As Table = ent
                            ' Each table is opened for write whether or not any cell ends up
                            ' changing.
                            aTable.UpgradeOpen()
                            ' This is reset per table; each row keeps its own flag below.
                            IsChanged = False
                            For row As Integer = 0 To aTable.Rows.Count - 1
                                Dim RowChanged As Boolean = False
                                PartList = ""
                                Try
                                    ' Rows without "Handle" custom data throw here; the catch
                                    ' leaves PartList empty, so the row is skipped.
                                    PartList = aTable.Rows(row).GetCustomData("Handle")
                                Catch

                                End Try


                                ' The "SYS" test ignores case, but the Replace calls below do not,
                                ' so only the exact strings "_SYS" and "KEY" are removed.
                                If PartList <> "" AndAlso PartList.ToUpper.Contains("SYS") Then
                                    '------- Remove -SYS if any
                                    PartList = PartList.Replace("_SYS", "")
                                    PartList = PartList.Replace("KEY", "")
                                    ' The handle string can hold several accessory keys separated
                                    ' by ";". Only elements for which Accessories.Item returns an
                                    ' accessory are processed.
                                    For Each elem As String In PartList.Split(";").ToArray()
                                        Dim accItem As Accessory = ActiveHydrawSystem.Accessories.Item(elem)
                                        If Not accItem Is Nothing Then
                                            ' The quantity is read once for each matching
                                            ' accessory, before the columns are visited.
                                            PartsQty = RowQuantity(aTable, row)
                                            For col As Integer = 0 To aTable.Columns.Count - 1
                                                Dim columnName As String = ""
                                                Try
                                                    columnName = aTable.Columns(col).GetCustomData("ColumnName")
                                                Catch ex As Exception

                                                End Try
                                                ' Columns whose name could not be read stay empty
                                                ' and are left untouched.
                                                If Not columnName = "" Then
                                                    Dim prp As PropertySpec
                                                    ' A ModelData property with the column's exact name
                                                    ' wins over the case-insensitive ITEMID match.
                                                    If accItem.ModelData.PropertyExists(columnName) Then
                                                        prp = accItem.ModelData.Item(columnName)
                                                    ElseIf columnName.ToUpperInvariant.Equals("ITEMID") Then
                                                        prp = accItem.ItemID
                                                    ElseIf columnName.ToUpperInvariant = "QTY" Or columnName.ToUpperInvariant = "QUANTITY" Then
                                                        ' This row's quantity was already read before the
                                                        ' column loop, so every column uses it. A non-numeric
                                                        ' quantity makes CInt throw, which aborts the whole
                                                        ' transaction.
                                                        PartsQty = CInt(aTable.Cells(row, col).Value)
                                                        ' Continue For moves on to the next column, so the
                                                        ' quantity cell itself is never rewritten from
                                                        ' accessory data.
                                                        Continue For
                                                    Else
                                                        Continue For
                                                    End If
                                                    ' An empty cell is given "" so that the ToString
                                                    ' comparisons below have a value to work on.
                                                    If aTable.Cells(row, col).Value Is Nothing Then
                                                        aTable.Cells(row, col).Value = ""
                                                    End If
                                                    Dim valstr As String = prp.Value
                                                    If prp.Datatype = PropertySpec.EnumDataType.Numerical Then
                                                        If Not prp.Value.Trim = "" Then
                                                            ' Example: a value of "2.5" with PartsQty 2 gives
                                                            ' valstr "5". A blank numerical value is left blank
                                                            ' instead of being multiplied.
                                                            valstr = prp.Value * PartsQty
                                                        End If
                                                    End If
                                                    Dim datastring As String
                                                    If prp.Name.Contains("{") Then
                                                        ' Everything from the last "{" in the name is
                                                        ' appended as a unit. For example, "5" with name
                                                        ' "Weight {kg}" becomes "5 (kg)" after the braces
                                                        ' are swapped below.
                                                        datastring = valstr & " " & prp.Name.Remove(0, prp.Name.LastIndexOf("{"))
                                                        datastring = datastring.Replace("{", "(")
                                                        datastring = datastring.Replace("}", ")")
                                                    Else
                                                        datastring = valstr
                                                    End If
                                                    ' The cell is rewritten only when it matches neither
                                                    ' the bare value nor the unit-suffixed form,
                                                    ' ignoring case. The second check repeats the first
                                                    ' when there is no unit.
                                                    If aTable.Cells(row, col).Value.ToString().ToUpperInvariant <> valstr.ToUpperInvariant Then
                                                        If aTable.Cells(row, col).Value.ToString().ToUpperInvariant <> datastring.ToUpperInvariant Then
                                                            ' The raw, unmultiplied property value is passed
                                                            ' together with its upper-cased internal name and
                                                            ' data type.
                                                            SetCustomData(aTable, row, col, prp.InternalName.ToUpperInvariant, prp.Value, prp.Datatype)
                                                            IsChanged = True
                                                            RowChanged = True
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                                If RowChanged = True Then
                                    ' The row flag is only set here and never cleared, so a row
                                    ' stays marked after later runs that find nothing to change.
                                    aTable.Rows(row).SetCustomData("IsChanged", "True")
                                End If
                            Next
                            If IsChanged = True Then

                                ' The application name must be registered in the drawing before it
                                ' can be used in XData.
                                RegisterXDataApp(doc, tr, "VESTHyDrawPartsList")

                                '---- Initiate X-Data to add in the BOM object ----
                                Dim commands As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer()
                                commands.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList")) '---- X-Data name 
                                commands.Add(New TypedValue(DxfCode.ExtendedDataReal, 0.0)) '----X-Data Sub-Name
                                ' The table keeps XData under the same application name, so later
                                ' runs of the selection filter still find it.
                                aTable.XData = commands
                            End If
                        End If
                    Next
                    ' A single commit covers every table, so an exception in any row rolls back
                    ' all tables edited so far.
                    tr.Commit()
                Catch ex As Exception
                    tr.Abort()
                    ' The error is only reported on the command line and is not rethrown.
                    doc.Editor.WriteMessage(vbLf & ex.Message)
                Finally
                    tr.Dispose()
                    docLock.Dispose()
                End Try
            End If
        End If
    End Sub


#End Region ' Systems List
#End Region ' System 

#End Region ' Common Function




#End Region ' Misc Sub & Function

End Class
