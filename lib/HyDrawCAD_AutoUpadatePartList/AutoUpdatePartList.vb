Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_ObjectsManager
Imports RenneRen

''' <summary>
''' Update Parts List, the item of 004's right-click menu on a table: the drawing's parts-list tables (019's,
''' tagged "VESTHyDrawPartsList") brought up to date with the objects manager's active system.
''' </summary>
Public Class AutoUpdatePartList

    <CommandMethod("UpdatePartList")> Public Sub UpdatePartList()
        ' Behind the licence check, as the parts-list commands are.
        Dim oLicence As New CLicenseCheck
        Dim strModule As String = String.Empty
        If oLicence.CheckLicenseOnCommandRun(strModule) = False Then Exit Sub
        UpdatePartListTables()
    End Sub

    ''' <summary>
    ''' The drawing's symbols are listed as the parts-list command lists them (019's list in its default
    ''' format, identical items grouped, each symbol's data as the objects manager's active system holds
    ''' it). A table row takes the part that shares one of its symbols' keys: its values, quantity and keys,
    ''' and the colours its cells had before a change marked them. A row that no part takes (its symbols
    ''' are gone) is deleted; a part that no row takes is added after the last row of the last table.
    ''' </summary>
    Public Shared Sub UpdatePartListTables()
        If Not HyDrawObjectsManager.IspartListTableAvailable() Then Exit Sub
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim Parts As DataTable
        TelvoVel.FPartsList.SetResourceManager(New RenneRo.ResManager)
        Using oList As New TelvoVel.FPartsList(New ObjectIdCollection(acDoc.Editor.SelectAll().Value.GetObjectIds()))
            Parts = oList.CreatePartsListForSelectedItems(True, True, True)
        End Using

        Dim Used As New List(Of DataRow)
        Dim Gone As New List(Of KeyValuePair(Of Table, Integer))
        Dim LastTable As Table = Nothing
        Dim LastRow As Integer
        Dim Filter() As TypedValue = {New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList")}
        Using oLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False),
              tr As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            For Each TableID As ObjectId In acDoc.Editor.SelectAll(New SelectionFilter(Filter)).Value.GetObjectIds()
                Dim oTable As Table = TryCast(tr.GetObject(TableID, OpenMode.ForWrite), Table)
                If oTable Is Nothing Then Continue For
                For Row As Integer = 0 To oTable.Rows.Count - 1
                    Dim Keys() As String = CustomData(oTable.Rows(Row), "Handle").Split(";"c)
                    If Keys(0) = "" Then Continue For
                    LastTable = oTable
                    LastRow = Row
                    Dim Part As DataRow = Parts.Rows.Cast(Of DataRow).FirstOrDefault(Function(p) Not Used.Contains(p) AndAlso p("Name").ToString.Split(";"c).Intersect(Keys).Any())
                    If Part Is Nothing Then
                        Gone.Add(New KeyValuePair(Of Table, Integer)(oTable, Row))
                    Else
                        Used.Add(Part)
                        WriteRow(oTable, Row, Part)
                    End If
                Next
                ' Up to date, as the parts-list command leaves a new table.
                Dim oBuffer As New ResultBuffer
                oBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList"))
                oBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, 1.0))
                oTable.XData = oBuffer
            Next
            If LastTable IsNot Nothing Then
                For Each Part As DataRow In Parts.Rows.Cast(Of DataRow).Except(Used).Reverse()
                    LastTable.InsertRows(LastRow + 1, 0.25, 1)
                    WriteRow(LastTable, LastRow + 1, Part)
                Next
            End If
            ' From the bottom up, so that the rows still to delete keep their places.
            For Each Row As KeyValuePair(Of Table, Integer) In Enumerable.Reverse(Gone)
                Row.Key.DeleteRows(Row.Value, 1)
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the part's value into each cell of its column (a cell that shows it already, as it is or with its
    ''' unit after it, in any case, is left), gives each cell back the colour kept in its "CellColor", and keys
    ''' the row to the part's symbols, unchanged and not erased.
    ''' </summary>
    Private Shared Sub WriteRow(ByVal oTable As Table, ByVal Row As Integer, ByVal Part As DataRow)
        For Col As Integer = 0 To oTable.Columns.Count - 1
            Dim ColumnName As String = CustomData(oTable.Columns(Col), "ColumnName")
            If ColumnName = "" OrElse Not Part.Table.Columns.Contains(ColumnName) Then Continue For
            Dim Value As String = Part(ColumnName).ToString
            Dim oCell As Cell = oTable.Cells(Row, Col)
            If Not (oCell.TextString.Equals(Value, StringComparison.OrdinalIgnoreCase) OrElse oCell.TextString.StartsWith(Value & " (", StringComparison.OrdinalIgnoreCase)) Then
                oCell.TextString = Value
            End If
            Dim CellColor As String = CustomData(oCell, "CellColor")
            If CellColor = "" Then CellColor = "0"
            oCell.ContentColor = Color.FromColorIndex(ColorMethod.ByAci, CShort(CellColor))
            oCell.SetCustomData("CellColor", CInt(CellColor))
        Next
        oTable.Rows(Row).SetCustomData("Handle", Part("Name").ToString)
        oTable.Rows(Row).SetCustomData("IsChanged", "False")
        oTable.Rows(Row).SetCustomData("IsErased", "False")
    End Sub

    ''' <summary>The range's custom data under the key, or "" where it has none.</summary>
    Private Shared Function CustomData(ByVal Range As CellRange, ByVal Key As String) As String
        Try
            Return CStr(Range.GetCustomData(Key))
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return ""
        End Try
    End Function

End Class
