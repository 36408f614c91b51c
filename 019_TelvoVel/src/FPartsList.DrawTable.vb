' Builds an AutoCAD table in model space from the rows of DataGridPartsList and packs strings into
' extended entity data. DrawPartsList asks for two corners and uses their vertical distance as a
' height limit. It fills rows from grid row noOfRowsCreated onward, then advances that counter, so
' each later call carries on from where the last table stopped. The heading row goes above, below
' or nowhere according to CurrentFormat.Heading. The table is tagged through RegisterXDataApp, and
' AddXDataToEntity uses the same registration before GetBufferFromString cuts a string into binary
' chunks.
Imports System.Windows.Forms
Imports RenneRo
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Collections
Imports Autodesk.AutoCAD.Geometry
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Text
Imports TelvoVel.Formats
Imports HyDrawCAD_CommonFunction.MiscMethods
Imports HyDrawCAD2021_Utility
Imports Acadapp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class FPartsList
    Inherits System.Windows.Forms.Form

#Region "Private Variables"
#End Region

    'Creates a parts list table with selected columns
    Private Sub DrawPartsList(ByRef UserCancelled As Boolean)
        Dim objSetting As New HyDrawCAD2021_Utility.Settings
        ' The result of ReadData replaces the freshly constructed object, and only its DrawingUnit
        ' is used here, to choose textHeight and DrawingUnit for this table.
        objSetting = CUtility.ReadData(Acadapp.DocumentManager.MdiActiveDocument)

        ' A setting of kImperial means inches; any other value falls back to millimetres.
        If objSetting.DrawingUnit = Settings.EnumUnitType.kImperial Then
            textHeight = CurrentFormat.TextSizeInch
            DrawingUnit = Settings.EnumDrawingLengthUnit.kInch
        Else
            textHeight = CurrentFormat.TextSizeMM
            DrawingUnit = Settings.EnumDrawingLengthUnit.kMm
        End If

        ''***************GETTING THE POINTS FROM USER
        Dim adoc As Document = Acadapp.DocumentManager.MdiActiveDocument
        Dim ed As Editor = adoc.Editor
        Dim ppo As New PromptPointOptions(vbLf & resManager.GetString("SelectAreaToCreatePartsListSpecifyFirstCorner"))
        Dim ppr As PromptPointResult = ed.GetPoint(ppo)
        Dim ip As Point3d
        Dim width As Double

        ' Any status other than OK counts as a cancel, and it returns before the transaction and
        ' document lock below are opened, so nothing needs releasing.
        If ppr.Status <> PromptStatus.OK Then
            UserCancelled = True
            Return
        End If
        ip = ppr.Value
        Dim pco As New PromptCornerOptions(vbLf & resManager.GetString("SpecifyOppositeCorner"), ip)

        ppr = ed.GetCorner(pco)

        If ppr.Status <> PromptStatus.OK Then
            UserCancelled = True
            acedPostCommandPrompt()
            Return
        End If

        acedPostCommandPrompt()
        ' The vertical span between the corners limits the table height, and the horizontal span
        ' is ignored. For corners at Y=10 and Y=2 the limit is 8, and ip becomes whichever corner
        ' has the larger Y, taking that corner's X as well.
        width = Math.Abs(ip.Y - ppr.Value.Y)
        If (ip.Y < ppr.Value.Y) Then
            ip = ppr.Value
        End If
        Dim oPartsListTable As Table
        Dim blockTblObj As BlockTable
        Dim block As BlockTableRecord
        Dim Style As Autodesk.AutoCAD.DatabaseServices.TableStyle
        Dim acDoc As Document = Acadapp.DocumentManager.MdiActiveDocument
        Dim db As Database = acDoc.Database
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = db.TransactionManager
        Dim myT As Transaction = tm.StartTransaction()
        Dim oDBDict As DBDictionary
        Dim oDBDictID As ObjectId
        ' Changing the database outside a command context needs a document lock, and the Finally
        ' block releases it and the transaction whether Commit or Abort ran.
        Dim DocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            blockTblObj = CType(myT.GetObject(db.BlockTableId, OpenMode.ForWrite), BlockTable)

            '********************GETTGING OR CREATING THE DEFUALT TABLE STYLE***********************************
            oDBDict = CType(myT.GetObject(acDoc.Database.TableStyleDictionaryId, OpenMode.ForRead), DBDictionary)
            ' GetAt throws when no style has this name, so the Catch branch is the create path:
            ' the dictionary is upgraded to write, a new style is stored under the same name and
            ' given initial properties, and it is registered with the transaction, while an
            ' existing style is only refreshed.
            Try
                oDBDictID = oDBDict.GetAt("HyDraw Parts List")
                Style = TryCast(myT.GetObject(oDBDictID, OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.TableStyle)
                UpdateTableStyleProperties(Style)
                SetTableTextStyle(acDoc, myT, Style)
            Catch ex As Exception
                oDBDict.UpgradeOpen()
                Dim oTableStyle As Autodesk.AutoCAD.DatabaseServices.TableStyle = New Autodesk.AutoCAD.DatabaseServices.TableStyle
                oDBDictID = oDBDict.SetAt("HyDraw Parts List", oTableStyle)
                SetTableStyleProperties(oTableStyle)
                SetTableTextStyle(acDoc, myT, oTableStyle)
                myT.AddNewlyCreatedDBObject(oTableStyle, True)
            End Try

            block = CType(myT.GetObject(blockTblObj(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

            oPartsListTable = New Table()
            oPartsListTable.TableStyle = oDBDictID
            oPartsListTable.Position = ip
            Try
                ' Column index -1 addresses the whole of row 0, and a failure here only shows a
                ' message while drawing goes on.
                CType(oPartsListTable.Cells(0, -1), CellRange).Style = "_HEADER"
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            If CurrentFormat.Heading = "Above" Then

                ' The last three grid columns are never drawn, so a grid with 8 columns gives
                ' table columns 0 to 4. Column 0 already exists in a new table and only gets its
                ' width, and every other column is inserted with its width from oArrayofWidth.
                For i As Integer = 0 To Me.DataGridPartsList.ColumnCount - 4
                    If i = 0 Then
                        oPartsListTable.Columns(i).Width = oArrayofWidth(i)
                        oPartsListTable.Cells(0, i).TextString = Me.DataGridPartsList.Columns(i).HeaderText
                    Else
                        oPartsListTable.InsertColumns(i, oArrayofWidth(i), 1)
                        oPartsListTable.Cells(0, i).TextString = Me.DataGridPartsList.Columns(i).HeaderText

                    End If
                    CType(oPartsListTable.Columns(i), CellRange).SetCustomData("ColumnName", Me.DataGridPartsList.Columns(i).Name)
                Next

                ' Row 0 holds the headings, so data starts at row 1.
                Dim r As Integer = 1
                For j As Integer = noOfRowsCreated To Me.DataGridPartsList.RowCount - 1
                    oPartsListTable.GenerateLayout()
                    ' Layout is regenerated first so Height counts the rows added so far. Once it
                    ' reaches the corner span the remaining grid rows are left for the next call,
                    ' and the j > noOfRowsCreated test makes sure at least one data row is always
                    ' drawn.
                    If (width <= oPartsListTable.Height And j > noOfRowsCreated) Then
                        Exit For
                    End If
                    oPartsListTable.InsertRows(r, 0.25, 1)
                    For k As Integer = 0 To Me.DataGridPartsList.ColumnCount - 4
                        ' Empty grid cells stay blank and get no CellColor data.
                        If (Not Me.DataGridPartsList.Rows(j).Cells(k).Value Is Nothing) Then
                            oPartsListTable.Cells(r, k).TextString = Me.DataGridPartsList.Rows(j).Cells(k).Value.ToString
                            CType(oPartsListTable.Cells(r, k), CellRange).SetCustomData("CellColor", CType(oPartsListTable.Cells(r, k), CellRange).ContentColor.ColorIndex)
                        End If
                    Next

                    ' Each table row records the grid's Name cell as Handle, and a Nothing there
                    ' throws and aborts the whole transaction through the outer Catch.
                    CType(oPartsListTable.Rows(r), CellRange).SetCustomData("Handle", Me.DataGridPartsList.Rows(j).Cells("Name").Value.ToString)
                    CType(oPartsListTable.Rows(r), CellRange).SetCustomData("IsChanged", "False")

                    r = r + 1
                Next
            ElseIf CurrentFormat.Heading = "Below" Then

                For i As Integer = 0 To Me.DataGridPartsList.ColumnCount - 4
                    If (i = 0) Then
                        oPartsListTable.Columns(i).Width = oArrayofWidth(i)
                    Else
                        oPartsListTable.InsertColumns(i, oArrayofWidth(i), 1)

                    End If
                    CType(oPartsListTable.Columns(i), CellRange).SetCustomData("ColumnName", Me.DataGridPartsList.Columns(i).Name)
                Next

                ' The new table's own row 0 takes the first data row. Each pass inserts a fresh
                ' row at r and fills row r - 1, so after n data rows the table has n + 1 rows, and
                ' the empty last one receives the headings below.
                Dim r As Integer = 1
                For j As Integer = noOfRowsCreated To Me.DataGridPartsList.RowCount - 1
                    oPartsListTable.GenerateLayout()
                    If (width <= oPartsListTable.Height And j > noOfRowsCreated) Then
                        Exit For
                    End If
                    oPartsListTable.InsertRows(r, 0.25, 1)
                    For k As Integer = 0 To Me.DataGridPartsList.ColumnCount - 4
                        If (Not Me.DataGridPartsList.Rows(j).Cells(k).Value Is Nothing) Then
                            oPartsListTable.Cells(r - 1, k).TextString = Me.DataGridPartsList.Rows(j).Cells(k).Value.ToString
                            CType(oPartsListTable.Cells(r - 1, k), CellRange).SetCustomData("CellColor", CType(oPartsListTable.Cells(r - 1, k), CellRange).ContentColor.ColorIndex)
                        End If
                    Next

                    CType(oPartsListTable.Rows(r - 1), CellRange).SetCustomData("Handle", Me.DataGridPartsList.Rows(j).Cells("Name").Value.ToString)
                    CType(oPartsListTable.Rows(r - 1), CellRange).SetCustomData("IsChanged", "False")

                    r = r + 1
                Next

                For i As Integer = 0 To Me.DataGridPartsList.ColumnCount - 4
                    oPartsListTable.Cells(oPartsListTable.Rows.Count - 1, i).TextString = Me.DataGridPartsList.Columns(i).HeaderText
                Next
            Else

                For i As Integer = 0 To Me.DataGridPartsList.ColumnCount - 4
                    If i = 0 Then
                        oPartsListTable.Columns(i).Width = oArrayofWidth(i)
                    Else
                        oPartsListTable.InsertColumns(i, oArrayofWidth(i), 1)

                    End If
                    CType(oPartsListTable.Columns(i), CellRange).SetCustomData("ColumnName", Me.DataGridPartsList.Columns(i).Name)
                Next

                ' With no heading, r starts at 0 and rows are inserted only after the first, so
                ' the table's original row 0 holds the first data row.
                Dim r As Integer = 0
                For j As Integer = noOfRowsCreated To Me.DataGridPartsList.RowCount - 1
                    oPartsListTable.GenerateLayout()
                    If (width <= oPartsListTable.Height And j > noOfRowsCreated) Then
                        Exit For
                    End If
                    If r > 0 Then
                        oPartsListTable.InsertRows(r, 0.25, 1)
                    End If
                    For k As Integer = 0 To Me.DataGridPartsList.ColumnCount - 4
                        If (Not Me.DataGridPartsList.Rows(j).Cells(k).Value Is Nothing) Then
                            oPartsListTable.Cells(r, k).TextString = Me.DataGridPartsList.Rows(j).Cells(k).Value.ToString
                            CType(oPartsListTable.Cells(r, k), CellRange).SetCustomData("CellColor", CType(oPartsListTable.Cells(r, k), CellRange).ContentColor.ColorIndex)
                        End If
                    Next

                    CType(oPartsListTable.Rows(r), CellRange).SetCustomData("Handle", Me.DataGridPartsList.Rows(j).Cells("Name").Value.ToString)
                    CType(oPartsListTable.Rows(r), CellRange).SetCustomData("IsChanged", "False")

                    r = r + 1
                Next
            End If
            For i As Integer = 0 To Me.DataGridPartsList.ColumnCount - 4
                Dim alignIndex As Integer = 0
                ' Alignment is looked up under "Key" plus the upper-cased column name. A value of
                ' 1 means centre and 2 means right, and a missing key or any other value gives
                ' left.
                If AlignmentHashTable.Contains("Key" + Me.DataGridPartsList.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture())) Then
                    alignIndex = CInt(AlignmentHashTable("Key" + Me.DataGridPartsList.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture())))
                End If
                Select Case alignIndex
                    Case 0
                        CType(oPartsListTable.Columns(i), CellRange).Alignment = CellAlignment.MiddleLeft
                    Case 1
                        CType(oPartsListTable.Columns(i), CellRange).Alignment = CellAlignment.MiddleCenter
                    Case 2
                        CType(oPartsListTable.Columns(i), CellRange).Alignment = CellAlignment.MiddleRight
                    Case Else
                        CType(oPartsListTable.Columns(i), CellRange).Alignment = CellAlignment.MiddleLeft
                End Select
            Next

            ' The counter advances by the number of data rows drawn, so the heading row is
            ' subtracted when one exists. For example, one heading row plus 6 data rows adds 6,
            ' and the next call starts 6 grid rows further on.
            If CurrentFormat.Heading = "Above" Or CurrentFormat.Heading = "Below" Then

                noOfRowsCreated = noOfRowsCreated + oPartsListTable.Rows.Count - 1
            Else
                noOfRowsCreated = noOfRowsCreated + oPartsListTable.Rows.Count

            End If

            SetAllignmentForCell(oPartsListTable, CurrentFormat.Heading)

            ' The text height chosen from the drawing unit is applied to every cell, headings
            ' included.
            CellRange.Create(oPartsListTable, 0, 0, oPartsListTable.Rows.Count - 1, oPartsListTable.Columns.Count - 1).TextHeight = textHeight
            oPartsListTable.GenerateLayout()
            block.AppendEntity(oPartsListTable)
            myT.AddNewlyCreatedDBObject(oPartsListTable, True)
            ' The application name must be in the RegApp table before XData naming it can be
            ' attached to the table.
            RegisterXDataApp(acDoc, myT, "VESTHyDrawPartsList")
            Dim oBuffer As ResultBuffer = New ResultBuffer
            oBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList"))
            oBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, 1.0))
            oPartsListTable.XData = oBuffer
            myT.Commit()
        Catch ex As Exception
            MsgBox(ex.Message)
            myT.Abort()
        Finally
            DocLock.Dispose()
            myT.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Appends an element such as &lt;Row3 Key = "AB"&gt;&lt;/Row3&gt; under the first child node
    ''' of MainStr, or starts a PartsList root with IsUpdated and an empty Rows attribute when
    ''' MainStr is empty. The key is inserted as raw text, and any parse or load error is swallowed,
    ''' leaving MainStr as it was.
    ''' </summary>
    Private Sub AddKeyToKeysXML(ByRef MainStr As String, rowIndex As Integer, key As String)

        Dim childNode As String = String.Empty
        Dim doc As XmlDocument
        childNode = String.Empty
        childNode = "<Row" & rowIndex

        childNode = childNode & " Key = """ & key & """"


        childNode = childNode & "></"

        childNode = childNode & "Row" & rowIndex & ">"
        doc = New XmlDocument()
        Try
            If (MainStr = String.Empty) Then
                doc.InnerXml = "<PartsList IsUpdated=""true"" Rows=""""" & ">" & childNode & "</PartsList>"
            Else
                doc.LoadXml(MainStr)
                Dim oxf As XmlDocumentFragment = doc.CreateDocumentFragment
                oxf.InnerXml = childNode
                doc.ChildNodes.Item(0).AppendChild(oxf)
            End If
            MainStr = doc.InnerXml
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Registers the application name, turns xmlStr into chunked XData and attaches it, replacing
    ''' whatever XData the entity held for that name. The entity must be open in a transaction so
    ''' that it can be upgraded to write.
    ''' </summary>
    Friend Shared Sub AddXDataToEntity(ByVal oTrans As Transaction, ByVal acDocument As Document, ByVal AppName As String, ByVal oEntity As Entity, ByVal xmlStr As String)
        Dim resbuf As ResultBuffer
        RegisterXDataApp(acDocument, oTrans, AppName)
        resbuf = GetBufferFromString(xmlStr, AppName)
        oEntity.UpgradeOpen()
        oEntity.XData = resbuf
    End Sub
    ''' <summary>
    ''' Opens the RegApp table through the top transaction and adds a record only when the name is
    ''' absent, so repeated calls for the same name add nothing.
    ''' </summary>
    Friend Shared Sub RegisterXDataApp(ByVal acDocument As Document, ByVal oTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal AppName As String)

        Dim acRegAppTable As RegAppTable
        acRegAppTable = CType(acDocument.Database.RegAppTableId.GetObject(OpenMode.ForWrite), RegAppTable)

        If acRegAppTable.Has(AppName) = False Then
            Dim acRegAppTableRec As New RegAppTableRecord

            acRegAppTableRec.Name = AppName
            acRegAppTable.Add(acRegAppTableRec)

            oTrans.AddNewlyCreatedDBObject(acRegAppTableRec, True)
        End If
    End Sub
    ''' <summary>
    ''' Builds a buffer that starts with the application name and continues with the UTF-8 bytes of
    ''' Str in binary chunks of at most 127 bytes.
    ''' </summary>
    Friend Shared Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As ResultBuffer
        Dim resbuf As New ResultBuffer
        resbuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))

        Dim utf8 As New UTF8Encoding()


        Dim cha(126) As Byte
        Dim offset As Integer = 0

        Dim s As Byte() = utf8.GetBytes(Str)
        ' The loop count comes from a floating divide rounded by CInt. For 300 bytes, 299/127
        ' rounds to 2, which gives three passes and chunks of 127, 127 and 46. An empty string
        ' gives one pass that adds nothing, so the buffer holds only the application name.
        For i As Integer = 0 To CInt((s.Length - 1) / 127)

            ' The strict comparison sends a tail of exactly 127 bytes to the second branch, which
            ' sizes the array to the remaining bytes.
            If offset < s.Length - 127 Then
                Array.Copy(s, offset, cha, 0, 127)
                resbuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, cha))
                offset = offset + 127
            ElseIf offset < s.Length Then
                Dim r As Integer = s.Length - offset
                ReDim cha(r - 1)
                Array.Copy(s, offset, cha, 0, r)
                resbuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, cha))
                offset = offset + 127
            End If
        Next
        Return resbuf
    End Function
End Class
