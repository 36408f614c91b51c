' Swaps a port block between its paired symbol variants and keeps its placement, data and
' connections. ChangePortType derives the replacement drawing path from the current symbol name
' and the checked state, then hands it to RelacePort. RelacePort imports that drawing, inserts the
' new block at the centre of the class-level oldPosition extents, copies properties and
' EnvelopeData xdata, rotates it, places its attributes with setAttibuteAlignment and erases the
' old block. UpdateDisplayTextLocation then puts matching attribute tags back at the positions
' saved from the old block. The port id is returned through NewPortID, and the connection update
' runs whether or not a replacement happened.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports CaldabexDB
Imports HyDrawCAD.Common
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD
Imports HyDrawCAD.Connections
Imports ADODB
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_CommonFunction.CCommand
Imports HyDrawCAD_InsertSymbol
Imports HyDrawSystem
Imports System.IO
Imports System.Runtime
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_ConnectionSelector
Imports HyDrawCAD2021_Utility.CUtility

Partial Public Class PropertyManager
    Inherits UserControl

    ''' <summary>
    ''' Only a Port goes through the path lookup; any other object is ignored. NewPortID is left for
    ''' RelacePort to set.
    ''' </summary>
    Private Sub ChangePortType(SelectedComp As Object, checkedstatus As String, ByRef NewPortID As ObjectId)
        If SelectedComp Is Nothing = False Then
            If TypeOf (SelectedComp) Is Port Then

                Dim CurrentSymbolName As String = String.Empty

                Dim OriginalSymbolName As String = String.Empty
                Dim NewExternalPortSymbolName As String = String.Empty

                Dim oHyDwUtility As New CUtility
                Dim SymbolFolderPath As String = "\Miscellaneous Symbols\dwg\"
                Dim CustomSymbolFolderPath As String = "\Miscellaneous Symbols\custom\dwg\"
                Dim match As Boolean = False

                ' The name is upper-cased here, so the comparisons below and the
                ' "_OPEN"/"_PLUGGED" suffix search are case-insensitive on the symbol side.
                CurrentSymbolName = SelectedComp.internalproperties.item("SymbolName").value.ToUpperInvariant()
                Dim DefaultPortSymbolLibraryPath As String = oHyDwUtility.SymbolLibraryPath
                ' checkedstatus is a String compared with True, so VB converts it to Boolean here:
                ' "True" takes the open-to-plugged branch and "False" takes the reverse.
                If checkedstatus = True Then
                    ' The five built-in shapes pair with the same name plus "1", e.g.
                    ' "00148CIRCLE" becomes SymbolLibraryPath + "\Miscellaneous
                    ' Symbols\dwg\00148CIRCLE1.dwg".
                    If CurrentSymbolName.Equals("00148CIRCLE") Or CurrentSymbolName.Equals("00148D LINE") Or
                    CurrentSymbolName.Equals("00148ELIPSE") Or CurrentSymbolName.Equals("00148RECTANGLE") Or
                    CurrentSymbolName.Equals("00148SQUARE") Then
                        'if from Circle to OpenCircle
                        NewExternalPortSymbolName = DefaultPortSymbolLibraryPath + SymbolFolderPath + CurrentSymbolName + "1" + ".dwg"
                    Else
                        If CurrentSymbolName.ToUpperInvariant.Contains("OPEN") = True Then
                            ' For custom symbols, the text from the last underscore onward is the
                            ' type. For example, a name ending "_OPEN" gives "_PLUGGED", and the
                            ' first custom file whose upper-cased path contains that text is
                            ' taken, in the order GetFiles returns.
                            Dim OPENUnderScrollIndex As Int32 = CurrentSymbolName.LastIndexOf("_")
                            Dim FileNameType As String = CurrentSymbolName.Substring(OPENUnderScrollIndex)
                            FileNameType = FileNameType.Replace("OPEN", "PLUGGED")
                            Dim filePaths() As String =
                IO.Directory.GetFiles(DefaultPortSymbolLibraryPath + CustomSymbolFolderPath)
                            For Each filePath As String In filePaths
                                If filePath.ToUpperInvariant.Contains(FileNameType) = True Then
                                    NewExternalPortSymbolName = filePath
                                    Exit For
                                End If
                            Next filePath
                        End If
                    End If
                Else
                    ' This is the reverse pairing: the trailing "1" is removed, so "00148SQUARE1"
                    ' maps back to "...\dwg\00148SQUARE.dwg".
                    If CurrentSymbolName.Equals("00148CIRCLE1") Or CurrentSymbolName.Equals("00148D LINE1") Or
                  CurrentSymbolName.Equals("00148ELIPSE1") Or CurrentSymbolName.Equals("00148RECTANGLE1") Or
                   CurrentSymbolName.Equals("00148SQUARE1") Then
                        'if from Circle to OpenCircle
                        CurrentSymbolName = CurrentSymbolName.Remove(CurrentSymbolName.Length - 1)
                        NewExternalPortSymbolName = DefaultPortSymbolLibraryPath + SymbolFolderPath + CurrentSymbolName + ".dwg"
                    Else
                        ' This mirrors the search above, from "_PLUGGED" back to "_OPEN". If no
                        ' file matches, the path stays empty.
                        If CurrentSymbolName.ToUpperInvariant.Contains("PLUGGED") = True Then
                            Dim OPENUnderScrollIndex As Int32 = CurrentSymbolName.LastIndexOf("_")
                            Dim FileNameType As String = CurrentSymbolName.Substring(OPENUnderScrollIndex)
                            FileNameType = FileNameType.Replace("PLUGGED", "OPEN")
                            Dim filePaths() As String =
                IO.Directory.GetFiles(DefaultPortSymbolLibraryPath + CustomSymbolFolderPath)
                            For Each filePath As String In filePaths
                                If filePath.ToUpperInvariant.Contains(FileNameType) = True Then
                                    NewExternalPortSymbolName = filePath
                                    Exit For
                                End If
                            Next filePath
                        End If
                    End If
                End If

                ' This runs even with an empty path. RelacePort then skips the replacement and
                ' only sets NewPortID and refreshes connections.
                RelacePort(SelectedComp, NewExternalPortSymbolName, oHyDwUtility, NewPortID)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replacement happens inside one transaction. Any exception aborts it, leaving the old block
    ''' in place, and NewPortID then falls back to the old block's id.
    ''' </summary>
    Private Sub RelacePort(SelectedComp As Object, NewExternalPortSymbolName As String, oHyDwUtility As CUtility, ByRef NewPortID As ObjectId)
        Dim SymbolHanldes As String
        Dim Db As Autodesk.AutoCAD.DatabaseServices.Database
        ' ShapeID is converted to Long to build the Handle of the existing block reference.
        ' GetObjectId is called with createIfNotFound False.
        SymbolHanldes = SelectedComp.Symbol.ShapeID
        Db = oDocument.Database
        Dim blnStream As Boolean = False
        Dim Hanlde As Handle = New Handle(CType(SymbolHanldes, Long))
        Dim oId As ObjectId = New ObjectId
        oId = Db.GetObjectId(blnStream, Hanlde, 0)
        If NewExternalPortSymbolName <> String.Empty Then
            Dim acTrans As Transaction = Nothing

            acTrans = oTransactionManager.StartTransaction()
            Try
                ' The old block is opened ForWrite, and openErased True also allows an erased
                ' object, because it is erased later in this same transaction.
                Dim PortSymbol As BlockReference = CType(acTrans.GetObject(oId, OpenMode.ForWrite, True), BlockReference)

                Dim st As String = String.Empty
                Dim FinalMessage As String = String.Empty
                Dim Attributes As New Dictionary(Of String, Point3d)
                ' GetReplaceSymbolInfo fills Attributes with the old block's tag locations, used
                ' at the end by UpdateDisplayTextLocation. Its return value becomes the new
                ' symbol's ItemID.
                st = GetReplaceSymbolInfo(PortSymbol, Attributes)
                ' Open the drawing to add
                Using acSymDb As Database = New Database(False, True)
                    acSymDb.ReadDwgFile(NewExternalPortSymbolName, System.IO.FileShare.Read _
                        , True, "")
                    ' Brings the symbol file's definitions into this drawing; the source database is
                    ' disposed as soon as Insert returns, or when reading or inserting throws.
                    Dim ExtDbId = oDocument.Database.Insert(String.Empty, acSymDb, True)
                End Using

                Dim oInsertSymbol As New CInsertSymbol
                ' The target point is the centre of oldPosition. For example, min (0,0,0) and max
                ' (4,2,0) give (2,1,0).
                oInsertSymbol.InsertPointX = (oldPosition.MinPoint.X + oldPosition.MaxPoint.X) / 2
                oInsertSymbol.InsertPointY = (oldPosition.MinPoint.Y + oldPosition.MaxPoint.Y) / 2
                oInsertSymbol.InsertPointZ = (oldPosition.MinPoint.Z + oldPosition.MaxPoint.Z) / 2

                Dim InsertionPoint As New Point3d((oldPosition.MinPoint.X + oldPosition.MaxPoint.X) / 2, (oldPosition.MinPoint.Y + oldPosition.MaxPoint.Y) / 2, (oldPosition.MinPoint.Z + oldPosition.MaxPoint.Z) / 2)
                oInsertSymbol.DataLibrary = "Generic"
                oInsertSymbol.SymbolType = "Hydraulics"

                oInsertSymbol.ComponentType = "Port"
                oInsertSymbol.DrawingName = oHyDwUtility.GetFileName(NewExternalPortSymbolName)
                oInsertSymbol.DrawingFolderPath = oHyDwUtility.GetFolderPath(NewExternalPortSymbolName)
                ''Pass ItemID to InsertSymbol
                oInsertSymbol.ItemID = st
                ' With AskInsertionPoint False, no point is requested from the user.
                oInsertSymbol.AskInsertionPoint = False
                Dim strReport As String = String.Empty
                Dim Objids As ObjectId
                ' A failed insert only shows the report. Objids is then still unset, so the
                ' GetObject below throws into the Catch and the transaction is aborted.
                If oInsertSymbol.InsertSymbol(Objids, strReport, True) = False Then
                    MsgBox(strReport)
                End If

                Dim NewSymbol As BlockReference = CType(acTrans.GetObject(Objids, OpenMode.ForRead), BlockReference)
                ' The block's base point need not be its visual centre, so it is moved by the gap
                ' between the extents centres. For example, a centre of (3,1,0) against a target
                ' of (2,1,0) gives a shift of (-1,0,0).
                Dim fromPt As Point3d = New Point3d((NewSymbol.GeometryExtentsBestFit.MaxPoint.X + NewSymbol.GeometryExtentsBestFit.MinPoint.X) / 2, (NewSymbol.GeometryExtentsBestFit.MaxPoint.Y + NewSymbol.GeometryExtentsBestFit.MinPoint.Y) / 2, (NewSymbol.GeometryExtentsBestFit.MaxPoint.Z + NewSymbol.GeometryExtentsBestFit.MinPoint.Z) / 2)
                Dim vector As Matrix3d = Matrix3d.Displacement(fromPt.GetVectorTo(InsertionPoint))
                NewSymbol.UpgradeOpen()
                NewSymbol.TransformBy(vector)
                NewSymbol.DowngradeOpen()

                'Copyprperty to new symbol
                CopyPropToNewSymbol(acTrans, PortSymbol, NewSymbol)

                Dim intAlignment As Int32 = 0
                ' The third value of the EnvelopeData xdata holds the alignment code. The whole
                ' buffer is copied to the new block so it keeps that envelope data.
                Dim oPortXdata As ResultBuffer = PortSymbol.GetXDataForApplication("EnvelopeData")
                If Not oPortXdata Is Nothing Then
                    Dim values As Autodesk.AutoCAD.DatabaseServices.TypedValue() = oPortXdata.AsArray()
                    intAlignment = CType(values(2).Value, Int32)

                    If Not NewSymbol.IsWriteEnabled Then
                        NewSymbol.UpgradeOpen()
                    End If
                    NewSymbol.XData = oPortXdata
                    Dim dbltotalRotation As Double = 0
                    ' Codes map to rotations: 2 gives 90, 1 gives 180 and 4 gives -90. Code 0 or
                    ' any other value gives 0. Attributes are then placed for the same code.
                    If intAlignment = 2 Then
                        dbltotalRotation = 90.0
                    ElseIf intAlignment = 1 Then
                        dbltotalRotation = 180.0
                    ElseIf intAlignment = 4 Then
                        dbltotalRotation = -90.0
                    End If
                    CCommand.RotateSymbol(acTrans, NewSymbol, dbltotalRotation)

                    setAttibuteAlignment(acTrans, NewSymbol, intAlignment)

                End If

                ' The old block is erased only after its properties and xdata are copied, so the
                ' new block inherits them.
                PortSymbol.Erase()
                HyDrawObjectsManager.UpdateActiveHyDrawSystem(NewSymbol.ObjectId)
                NewPortID = Objids

                ' Connections listed in polyLineList are rebuilt against the new block.
                If polyLineList.Count > 0 Then
                    Me.ConnectionReCreation(acTrans, NewSymbol)
                End If

                ' This runs after rotation and alignment, so any tag present in the old block's
                ' saved locations ends up at its earlier spot.
                UpdateDisplayTextLocation(acTrans, NewSymbol, Attributes)

                acTrans.Commit()

            Catch ex As Exception
                acTrans.Abort()

            Finally
                acTrans.Dispose()

            End Try
        End If
        ' This covers a skipped or aborted replacement, so the caller still receives a valid port
        ' id.
        If NewPortID.IsNull = True Then
            NewPortID = oId
        End If
        ' The connection update runs in every path, including when no file was found.
        Dim oComM As CCommand = New CCommand(oDocument)
        oComM.UpdateConnection(oDocument)
        oComM = Nothing
    End Sub
    ''' <summary>
    ''' A justified ITEM# keeps its alignment point while other tags keep their insertion position; any error
    ''' ends the loop silently.
    ''' </summary>
    Public Sub UpdateDisplayTextLocation(acTrans As Transaction, ByRef NewSymbol As BlockReference, ReplacedSymbolDisplayPropLocationDict As Dictionary(Of String, Point3d))
        ' Tags are matched through the dictionary's own key comparison, which is case-sensitive
        ' for the dictionary RelacePort builds. Only the ITEM# test ignores case.
        Try
            Dim attRefCol As Autodesk.AutoCAD.DatabaseServices.AttributeCollection = NewSymbol.AttributeCollection

            For Each attId As ObjectId In attRefCol
                Dim attRef As AttributeReference = CType(acTrans.GetObject(attId, OpenMode.ForWrite), AttributeReference)
                If ReplacedSymbolDisplayPropLocationDict.ContainsKey(attRef.Tag.ToString) Then
                    ' Text that is not default-aligned is anchored at AlignmentPoint, so that
                    ' point is restored for ITEM#. Other tags get Position.
                    If attRef.Tag.ToUpperInvariant.Equals("ITEM#") And Not attRef.IsDefaultAlignment Then
                        attRef.AlignmentPoint = ReplacedSymbolDisplayPropLocationDict(attRef.Tag.ToString)
                    Else
                        attRef.Position = ReplacedSymbolDisplayPropLocationDict(attRef.Tag.ToString)
                    End If
                End If
                ' Each attribute is downgraded and disposed whether or not it matched.
                attRef.DowngradeOpen()
                attRef.Dispose()
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Visible attributes are moved to one side of the block's extents chosen by the alignment
    ''' code. An error on one attribute is swallowed and the loop moves to the next.
    ''' </summary>
    Private Shared Sub setAttibuteAlignment(acTrans As Transaction, PortSymbol As BlockReference, Alignment As Int32)
        Dim MaxPt As Point3d = PortSymbol.GeometryExtentsBestFit.MaxPoint
        Dim MintPt As Point3d = PortSymbol.GeometryExtentsBestFit.MinPoint

        Dim parPort As New Collection

        Dim attRefCol As Autodesk.AutoCAD.DatabaseServices.AttributeCollection = PortSymbol.AttributeCollection
        Dim ToPoint As Point3d
        Dim FromPoint As Point3d
        Dim dblVerOffset As Double = 0.0
        Dim dblHorOffset As Double = 0.0
        For Each attId As ObjectId In attRefCol
            Dim ansRef As AttributeReference = CType(acTrans.GetObject(attId, OpenMode.ForWrite), AttributeReference)
            Try
                If ansRef.Invisible = False Then
                    ' Half the text height serves as the gap between the block and its text, and
                    ' as the extra spacing when stacking.
                    Dim hgt As Double = ansRef.Height / 2


                    Dim propext As Extents3d
                    ' Empty text has no useful extents, so a box 6 heights wide and 1 height tall
                    ' from Position stands in for it.
                    If ansRef.TextString.Trim <> String.Empty Then
                        propext = ansRef.GeometricExtents
                    Else
                        propext = New Extents3d(ansRef.Position, New Point3d(ansRef.Position.X + ansRef.Height * 6, ansRef.Position.Y + ansRef.Height, 0))
                    End If

                    ' For code 0, text is stacked above the block with its left edge unchanged.
                    ' With height 2, hgt is 1: the first text's bottom sits at MaxPt.Y+1, the
                    ' offset becomes 3, and the next text's bottom sits at MaxPt.Y+4.
                    If Alignment = 0 Then
                        FromPoint = New Point3d(propext.MinPoint.X, MaxPt.Y + hgt + dblVerOffset, 0.0)
                        Try
                            ' If setting AlignmentPoint throws, Position is moved by the same
                            ' displacement instead.
                            ansRef.AlignmentPoint = ansRef.AlignmentPoint.TransformBy(Matrix3d.Displacement(propext.MinPoint.GetVectorTo(FromPoint)))
                        Catch
                            ansRef.Position = ansRef.Position.TransformBy(Matrix3d.Displacement(propext.MinPoint.GetVectorTo(FromPoint)))
                        End Try
                        dblVerOffset = dblVerOffset + (ansRef.Height + hgt)
                    ElseIf Alignment = 1 Then
                        FromPoint = New Point3d(propext.MaxPoint.X, MintPt.Y - hgt - dblVerOffset, 0.0)
                        Try
                            ansRef.AlignmentPoint = ansRef.AlignmentPoint.TransformBy(Matrix3d.Displacement(propext.MaxPoint.GetVectorTo(FromPoint)))
                        Catch
                            ansRef.Position = ansRef.Position.TransformBy(Matrix3d.Displacement(propext.MaxPoint.GetVectorTo(FromPoint)))
                        End Try
                        dblVerOffset = dblVerOffset + (ansRef.Height + hgt)
                    ElseIf Alignment = 2 Then
                        Dim varHOffset As Double = 0
                        If ansRef.TextString.Trim = String.Empty Then
                            varHOffset = ansRef.Height * 2
                        End If
                        ToPoint = New Point3d(propext.MaxPoint.X + varHOffset, propext.MaxPoint.Y, 0.0)
                        FromPoint = New Point3d(MintPt.X - hgt, ToPoint.Y, 0.0)
                        Try
                            ansRef.AlignmentPoint = ansRef.AlignmentPoint.TransformBy(Matrix3d.Displacement(ToPoint.GetVectorTo(FromPoint)))
                        Catch
                            ansRef.Position = ansRef.Position.TransformBy(Matrix3d.Displacement(ToPoint.GetVectorTo(FromPoint)))
                        End Try

                    ElseIf Alignment = 4 Then
                        FromPoint = New Point3d(MaxPt.X + hgt, propext.MinPoint.Y, 0.0)
                        Try
                            ansRef.AlignmentPoint = ansRef.AlignmentPoint.TransformBy(Matrix3d.Displacement(propext.MinPoint.GetVectorTo(FromPoint)))
                        Catch
                            ansRef.Position = ansRef.Position.TransformBy(Matrix3d.Displacement(propext.MinPoint.GetVectorTo(FromPoint)))
                        End Try
                    End If

                End If
            Catch

            End Try


            ansRef.DowngradeOpen()
        Next
    End Sub

End Class
