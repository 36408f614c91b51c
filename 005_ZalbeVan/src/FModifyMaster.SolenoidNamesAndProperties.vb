' Reads solenoid labels and manages property display text in the drawing's model space. Solenoid
' text is found either by extended data registered under a shape name or by layer. US and EU names
' sit on separate layers, are paired by distance, and fill a grid row as "primary|equivalent".
' Property names come from a component-type table held in oDisplayPropTable, which listProps shows
' and GetInternalName maps back to attribute tags. The add and rotate buttons then create, update
' or turn attribute definitions carrying those tags, each inside a document lock and its own
' transaction.
#Region " Imports "
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
#End Region
Partial Friend Class FModifyMaster
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Scans every model-space DBText for extended data registered under the application name
    ''' ShapeName. For a match, the text becomes ID and its ObjectId becomes the result. Its 32-bit
    ''' integer xdata sets Visible, and its ASCII strings fill SolNameUS then SolNameEU. If no text
    ''' matches, ID is empty, Visible is False, the returned ObjectId is the default null id, and
    ''' both name arguments keep whatever the caller passed in.
    ''' </summary>
    Public Function ReadSolenoidID(ByVal ShapeName As String, ByRef ID As String, ByRef Visible As Boolean, ByRef SolNameUS As String, ByRef SolNameEU As String) As ObjectId
        ID = String.Empty
        Visible = False
        Dim qSolenoid As BlockTableRecordEnumerator
        Dim oEntity As Entity = Nothing
        Dim oText As BlockReference = Nothing
        ReadSolenoidID = Nothing
        Using docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using dbTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    ' Declared outside the loop, so the counter is never reset between matching
                    ' texts. Across the whole scan only the first two ASCII xdata strings are
                    ' taken: the first as the US name and the second as the EU name.
                    Dim ValueCount As Integer = 0
                    Dim dbBlockTable As Autodesk.AutoCAD.DatabaseServices.BlockTable
                    dbBlockTable = dbTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim dbBTRecord As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                    dbBTRecord = dbTrans.GetObject(dbBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    Dim BlockTableRecordEnumerator As BlockTableRecordEnumerator = dbBTRecord.GetEnumerator()
                    ' The loop does not stop at the first match, so with several tagged texts the
                    ' last one in model-space order supplies ID and the returned ObjectId.
                    For Each objId As ObjectId In dbBTRecord
                        oEntity = TryCast(dbTrans.GetObject(objId, OpenMode.ForRead), Entity)
                        If TypeOf oEntity Is DBText Then
                            Dim oText1 As DBText = TryCast(oEntity, DBText)
                            Dim resBuf As ResultBuffer = oText1.GetXDataForApplication(ShapeName)
                            If Not resBuf Is Nothing Then
                                ID = oText1.TextString
                                ReadSolenoidID = oText1.ObjectId
                                resBuf.Dispose()
                                ' The buffer from the presence check was disposed above, so the
                                ' xdata is fetched again before its values are walked.
                                resBuf = oText1.GetXDataForApplication(ShapeName)
                                If Not resBuf Is Nothing Then
                                    For Each trb As TypedValue In resBuf
                                        If trb.TypeCode = DxfCode.ExtendedDataInteger32 Then
                                            ' The integer is converted to Boolean, so any nonzero
                                            ' value gives True. If several integers are present,
                                            ' the last one wins.
                                            Visible = trb.Value
                                        End If
                                        If trb.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                            If ValueCount = 0 Then
                                                SolNameUS = trb.Value
                                                ValueCount += 1
                                            ElseIf ValueCount = 1 Then
                                                SolNameEU = trb.Value
                                                ValueCount += 1
                                            End If
                                        End If
                                    Next
                                    resBuf.Dispose()
                                End If
                            End If
                        End If
                    Next
                    dbTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Only AutoCAD runtime exceptions are caught here. In that case the outputs
                    ' keep whatever values were set before the failure.
                    dbTrans.Abort()
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Fills the label cell of grid row oInt from a solenoid text on the layer matching the
    ''' configured naming style: ISO_TEX_DES_US for the kus style, ISO_TEX_DES_EU otherwise. The
    ''' cell value is the localized "Solenoid" word plus the text. The Tag holds
    ''' "primary|equivalent", where the equivalent comes from GetEquivalentSolenoidName. Each
    ''' matching text overwrites the same row, so the last one in model-space order is what remains.
    ''' </summary>
    Private Sub ReadSolenoidName(ByVal oInt As Integer)
        Dim oX As Double = System.Double.MaxValue
        Dim oY As Double = System.Double.MaxValue
        Dim qSolenoidText As BlockTableRecordEnumerator
        Using docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using dbTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim dbBlockTable As Autodesk.AutoCAD.DatabaseServices.BlockTable
                    dbBlockTable = dbTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim dbBTRecord As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                    Dim oEntity As Entity
                    dbBTRecord = dbTrans.GetObject(dbBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    Dim BlockTableRecordEnumerator As BlockTableRecordEnumerator = dbBTRecord.GetEnumerator()
                    Dim i As Integer = 0
                    For Each objId As ObjectId In dbBTRecord
                        oEntity = TryCast(dbTrans.GetObject(objId, OpenMode.ForRead), Entity)
                        If TypeOf oEntity Is DBText Then
                            Dim oText As DBText = TryCast(oEntity, DBText)
                            If oHydSettings.SolinoidNamingStyle = HyDrawCAD2021_Utility.Settings.EnumSolenoidNamingStyle.kus Then
                                If oText.Layer.ToString = "ISO_TEX_DES_US" Then
                                    DataGridViewSolenoid.Rows(oInt).Cells(0).Value = resManager.GetString("Solenoid") & " " & oText.TextString
                                    DataGridViewSolenoid.Rows(oInt).Cells(0).Tag = oText.TextString & "|" & GetEquivalentSolenoidName(oText)
                                End If
                            Else
                                If oText.Layer.ToString = "ISO_TEX_DES_EU" Then
                                    DataGridViewSolenoid.Rows(oInt).Cells(0).Value = resManager.GetString("Solenoid") & " " & oText.TextString
                                    DataGridViewSolenoid.Rows(oInt).Cells(0).Tag = oText.TextString & "|" & GetEquivalentSolenoidName(oText)
                                End If
                            End If
                        End If
                    Next
                    dbTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    dbTrans.Abort()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Looks for the counterpart of ForSolShape on the other naming layer: EU when the style is
    ''' kus, US otherwise. The counterpart's insertion point must lie closer than ForSolShape's
    ''' width factor. Example: a text at (10,5) with width factor 1.2 and a candidate at (10.6,5.8)
    ''' are 1.0 apart, so they pair; with width factor 1.0 they do not, because the test is strictly
    ''' less than. Without a match, the method falls back to ForSolShape's own string.
    ''' </summary>
    Private Function GetEquivalentSolenoidName(ByVal ForSolShape As DBText) As String
        Dim oX As Double = ForSolShape.Position.X
        Dim oY As Double = ForSolShape.Position.Y
        Dim oSCW As Double = ForSolShape.WidthFactor
        Using docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using dbTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim dbBlockTable As Autodesk.AutoCAD.DatabaseServices.BlockTable
                    dbBlockTable = dbTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim dbBTRecord As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                    Dim oEntity As Entity
                    Dim qSolenoidText As BlockTableRecordEnumerator
                    dbBTRecord = dbTrans.GetObject(dbBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    Dim BlockTableRecordEnumerator As BlockTableRecordEnumerator = dbBTRecord.GetEnumerator()
                    For Each objId As ObjectId In dbBTRecord
                        oEntity = TryCast(dbTrans.GetObject(objId, OpenMode.ForRead), Entity)
                        ' The handle comparison keeps the method from pairing the shape with
                        ' itself.
                        If TypeOf oEntity Is DBText And oEntity.Handle.Equals(ForSolShape.Handle) = False Then
                            Dim oText As DBText = TryCast(oEntity, DBText)
                            If oHydSettings.SolinoidNamingStyle = HyDrawCAD2021_Utility.Settings.EnumSolenoidNamingStyle.kus Then
                                If oText.Layer.ToString = "ISO_TEX_DES_EU" Then
                                    Dim oEU_X As Double = oText.Position.X
                                    Dim oEU_Y As Double = oText.Position.Y
                                    If Math.Abs(Math.Sqrt((oX - oEU_X) * (oX - oEU_X) + (oY - oEU_Y) * (oY - oEU_Y))) < oSCW Then
                                        ' Returning from inside the Using blocks disposes the
                                        ' transaction without a commit. Only reads were made, so
                                        ' nothing is lost.
                                        Return oText.TextString
                                    End If
                                End If
                            Else
                                If oText.Layer.ToString = "ISO_TEX_DES_US" Then
                                    Dim oEU_X As Double = oText.Position.X
                                    Dim oEU_Y As Double = oText.Position.Y
                                    If Math.Abs(Math.Sqrt((oX - oEU_X) * (oX - oEU_X) + (oY - oEU_Y) * (oY - oEU_Y))) < oSCW Then
                                        Return oText.TextString
                                    End If
                                End If
                            End If
                        End If
                    Next
                    dbTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    dbTrans.Abort()
                End Try
            End Using
        End Using
        Return ForSolShape.TextString
    End Function

    ''' <summary>
    ''' Plane distance between (x1,y1) and (x2,y2). Note the argument order is x1, x2, y1, y2.
    ''' Example: DistanceFromPoint(0, 3, 0, 4) returns 5.
    ''' </summary>
    Public Function DistanceFromPoint(x1 As Double, x2 As Double, y1 As Double, y2 As Double) As Double
        DistanceFromPoint = Math.Abs(Math.Sqrt((x1 - x2) * (x1 - x2) + (y1 - y2) * (y1 - y2)))
    End Function

    ''' <summary>
    ''' Builds the symbol database path from the first library detail row for mvrLibraryID:
    ''' SymbolLibraryPath\LibraryName\MenuData\DataBaseName. It looks up strSymbolName there and
    ''' loads the display properties of that symbol's component type into oDisplayPropTable. It also
    ''' sets mvarCompType. Column 2 of each property row (the display name) is added to listProps.
    ''' </summary>
    Private Sub LocadDisplayProperty()
        Dim oDrawSymbolTable As DataTable = Nothing
        Dim oDBAccess As New HyDrawCAD_DataInterface.HyDrawGenData
        Dim oTable As DataTable = oDBAccess.GetLibraryDetail(mvrLibraryID)
        oDBAccess.Dispose()
        oDBAccess = Nothing
        Dim utility As New HyDrawCAD2021_Utility.CUtility
        ' Assumes the library lookup returned at least one row.
        Dim strDBFName As String = utility.SymbolLibraryPath & "\" & oTable.Rows(0)!LibraryName & "\MenuData\" & oTable.Rows(0)!DataBaseName
        Dim oSymDBAccess As New HyDrawCAD_DataInterface.SymbolLibraryData(strDBFName)
        oDrawSymbolTable = oSymDBAccess.GetSymbolDetailsByDrawingName(strSymbolName)
        oSymDBAccess.Dispose()
        oSymDBAccess = Nothing
        utility = Nothing
        If Not oDrawSymbolTable Is Nothing Then
            If oDrawSymbolTable.Rows.Count > 0 Then
                Try
                    Dim _CompTypeID As Integer = oDrawSymbolTable.Rows(0)!ComponentTypeID
                    Dim comdata As New HyDrawCAD_DataInterface.ComponentData
                    oDisplayPropTable = comdata.GetComponentDisplayProperties(_CompTypeID)
                    mvarCompType = comdata.GetCompTypeFromCompTypeID(_CompTypeID)
                    comdata.Dispose()
                    comdata = Nothing
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try
            End If
        End If
        ' Appends without clearing listProps, so repeated calls add the names again.
        If Not oDisplayPropTable Is Nothing Then
            For i As Integer = 0 To oDisplayPropTable.Rows.Count - 1 Step 1
                listProps.Items.Add(oDisplayPropTable.Rows(i)(2))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Linear search mapping a display name (column 2) to its internal name (column 1), which is
    ''' used as an attribute tag. The first match wins. Returns an empty string when no row matches.
    ''' It relies on LocadDisplayProperty having filled oDisplayPropTable.
    ''' </summary>
    Private Function GetInternalName(ByVal DisplayName As String) As String
        For i As Integer = 0 To oDisplayPropTable.Rows.Count - 1 Step 1
            If oDisplayPropTable.Rows(i)(2) = DisplayName Then
                Return oDisplayPropTable.Rows(i)(1)
            End If
        Next
        Return String.Empty
    End Function

    Private Sub BtnAdd_Click(sender As System.Object, e As System.EventArgs) Handles BtnAddProp.Click
        ' The new attribute's text height is fixed at 2.5. The configured display size only drives
        ' the vertical spacing below.
        Dim PropDisplayTextSize As Double = 2.5
        Dim oTextHeight As Double = oHydSettings.DisplayTextSizeMM
        ' Stacks property texts under the ITEM# attribute by list position. Example: with
        ' DisplayTextSizeMM 2.5 and the third item selected (index 2), the offset is 2.5*1.5 +
        ' 2.5*2 = 8.75 drawing units below ITEM#.
        Dim oDistanceFromItemID As Double = oTextHeight * 1.5 + oTextHeight * listProps.SelectedIndex
        Dim oInternalTextName As String = GetInternalName(listProps.SelectedItem)
        Dim oDisplayText As String = "<" & listProps.SelectedItem & ">"
        AddDisplayTextShape(listProps.SelectedItem, oInternalTextName, oDisplayText, PropDisplayTextSize, True, oDistanceFromItemID)
        Dim oInt As Integer = listProps.SelectedIndex
        ' Setting the index to -1 and back forces SelectedIndexChanged to fire again, so the
        ' button states are re-evaluated after the attribute is added. Assigning the same index
        ' directly would not raise the event.
        listProps.SelectedIndex = -1
        listProps.SelectedIndex = oInt
    End Sub

    ''' <summary>
    ''' Updates or creates the model-space attribute definition whose tag matches PropInternalName,
    ''' compared case-insensitively. An existing one gets new text, height and invisibility and is
    ''' never moved. Otherwise a new definition is placed DistanceFromItemID below the ITEM#
    ''' attribute on layer ISO_TEX_DES, in the database's current colour. Visible only sets the
    ''' Invisible flag when updating an existing definition.
    ''' </summary>
    Public Sub AddDisplayTextShape(PropDisplayName As String, PropInternalName As String, oText As String, TextHeight As Double, Visible As Boolean, DistanceFromItemID As Double)
        Using docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using dbTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim qAttribute As AttributeDefinition = Nothing
                    Dim qAttributeExists As Boolean = False
                    Dim oShapeLocation As Point3d = Nothing

                    Dim dbBlockTable As Autodesk.AutoCAD.DatabaseServices.BlockTable
                    dbBlockTable = dbTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim dbBTRecord As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                    dbBTRecord = dbTrans.GetObject(dbBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    Dim oEntity As Entity
                    Dim qSolenoidText As BlockTableRecordEnumerator
                    Dim BlockTableRecordEnumerator As BlockTableRecordEnumerator = dbBTRecord.GetEnumerator()
                    For Each objId As ObjectId In dbBTRecord
                        oEntity = TryCast(dbTrans.GetObject(objId, OpenMode.ForRead), Entity)
                        If TypeOf oEntity Is AttributeDefinition Then
                            qAttribute = TryCast(oEntity, AttributeDefinition)
                            If qAttribute.Tag.ToUpper = PropInternalName.ToUpper Then
                                'Attribute Already Exists. Changing Text information if required
                                qAttribute.UpgradeOpen()
                                ' The unit suffix from GetUnitsString is appended after a space,
                                ' and Trim drops that space when the units are empty. Example:
                                ' "<Pressure>" with "bar" gives "<Pressure> bar", and with no
                                ' units gives "<Pressure>".
                                qAttribute.TextString = (oText & " " & GetUnitsString(PropDisplayName)).Trim
                                qAttribute.Height = TextHeight
                                qAttribute.Invisible = Not Visible
                                qAttributeExists = True
                                Exit For
                            Else
                                If qAttribute.Tag.ToUpper = "ITEM#".ToUpper Then
                                    ' Remembers the ITEM# position for placement. The loop only
                                    ' runs to the end when no tag matches, which is exactly the
                                    ' case where this position is used. With several ITEM#
                                    ' definitions, the last one wins.
                                    oShapeLocation = qAttribute.Position
                                End If
                            End If
                        End If
                    Next
                    If qAttributeExists = False Then
                        'Attribute does not exist.
                        qAttribute = New AttributeDefinition
                        qAttribute.Tag = PropInternalName
                        qAttribute.Visible = True
                        qAttribute.TextString = (oText & " " & GetUnitsString(PropDisplayName)).Trim
                        ' If no ITEM# definition was seen, oShapeLocation is still the zero point,
                        ' so the new definition lands at (0, -DistanceFromItemID).
                        qAttribute.Position = New Point3d(oShapeLocation.X, oShapeLocation.Y - DistanceFromItemID, 0)
                        qAttribute.Height = TextHeight
                        qAttribute.LayerId = GetLayer(acDoc, dbTrans, "ISO_TEX_DES")
                        ' Preset makes the attribute take its default value without prompting when
                        ' the block is inserted.
                        qAttribute.Preset = True
                        dbBTRecord.AppendEntity(qAttribute)
                        dbTrans.AddNewlyCreatedDBObject(qAttribute, True)
                        ' Set after the definition joins the database, since Database is only
                        ' available on a database-resident object.
                        qAttribute.Color = qAttribute.Database.Cecolor
                    End If
                    dbTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    dbTrans.Abort()
                    MsgBox(ex.Message)
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Turns the first attribute definition whose tag matches PropertyName, compared
    ''' case-insensitively, by RotationAngle degrees. The constant is pi/180, so 90 adds about
    ''' 1.5708 radians to the current rotation. AdjustAlignment then recomputes the alignment point
    ''' for the new angle. The Finally block refreshes the screen and releases the lock and
    ''' transaction, which are created without Using blocks.
    ''' </summary>
    Private Sub RotateDisplayText(RotationAngle As Double, PropertyName As String)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Try

                Dim dbBlockTable As Autodesk.AutoCAD.DatabaseServices.BlockTable
                dbBlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                Dim dbBTRecord As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                dbBTRecord = acTrans.GetObject(dbBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim oEntity As Entity
                Dim qText As AttributeDefinition
                Dim qSolenoidText As BlockTableRecordEnumerator
                Dim BlockTableRecordEnumerator As BlockTableRecordEnumerator = dbBTRecord.GetEnumerator()
                For Each objId As ObjectId In dbBTRecord
                    oEntity = TryCast(acTrans.GetObject(objId, OpenMode.ForRead), Entity)
                    If TypeOf oEntity Is AttributeDefinition Then
                        qText = TryCast(oEntity, AttributeDefinition)
                        If qText.Tag.ToUpper = PropertyName.ToUpper Then
                            qText.UpgradeOpen()
                            qText.Rotation = qText.Rotation + RotationAngle * 0.017453292519943295
                            qText.AdjustAlignment(acDoc.Database)
                            Exit For
                        End If
                    End If
                Next
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                MsgBox(ex.Message)
            End Try
        Finally
            acDoc.Editor.UpdateScreen()
            docLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Positive angles turn counterclockwise in AutoCAD, so Rotate Left adds 90 degrees.
    ''' </summary>
    Private Sub BtnRotateLeft_Click(sender As System.Object, e As System.EventArgs) Handles BtnRotateLeft.Click
        If listProps.SelectedItem Is Nothing Then Exit Sub
        Dim InternalPropertyName As String = GetInternalName(listProps.SelectedItem)
        RotateDisplayText(90, InternalPropertyName)
    End Sub

    ''' <summary>
    ''' A negative angle turns clockwise, so Rotate Right subtracts 90 degrees.
    ''' </summary>
    Private Sub BtnRotateRight_Click(sender As System.Object, e As System.EventArgs) Handles BtnRotateRight.Click
        If listProps.SelectedItem Is Nothing Then Exit Sub
        Dim InternalPropertyName As String = GetInternalName(Me.listProps.SelectedItem)
        RotateDisplayText(-90, InternalPropertyName)
    End Sub

    ''' <summary>
    ''' When GetChildShape reports True for the selected property's tag, Add is disabled and the
    ''' rotate and delete buttons are enabled. Otherwise only Add is enabled, and the other buttons
    ''' keep their previous state. When the selection is cleared (index -1), nothing changes.
    ''' </summary>
    Private Sub listProps_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles listProps.SelectedIndexChanged
        If Not listProps.SelectedItem Is Nothing Then
            Dim InternalPropertyName As String = GetInternalName(listProps.SelectedItem)
            Dim oStatus As Boolean = GetChildShape(InternalPropertyName)
            If oStatus = True Then
                BtnAddProp.Enabled = False
                BtnRotateRight.Enabled = True
                BtnRotateLeft.Enabled = True
                butDeleteProp.Enabled = True
            Else
                BtnAddProp.Enabled = True
            End If
        End If
    End Sub

End Class
