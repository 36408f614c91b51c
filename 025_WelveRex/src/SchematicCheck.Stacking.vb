' Checks schematic symbols in the active drawing. It tests whether a symbol's port is tied to a
' connection or touches a terminator block, and whether a block reference sits edge to edge
' against another. It also records each symbol's extents and component data for alignment checks.
' Class-level state is shared across calls: oDoc for the database and editor, the TerminatorsID
' cache (filled on first need and then reused), BlkRefCollection as the candidates for stacking,
' and SymbolBoundingBoxColl, which collects AlignmentBoxData entries.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports HyDrawCAD_Connections
Imports HyDrawCAD_InsertSymbol

Partial Public Class SchematicCheck

    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True if any connection names this port and symbol at either its start or its end.
    ''' Failing that, it returns True if a tiny circle at the port's world position intersects any
    ''' terminator block. Any exception aborts the transaction and returns the value reached so far.
    ''' </summary>
    Public Function IsSymbolPortConnected(ByVal SymbolBlk As BlockReference, ByVal PortBlockRef As BlockReference, ByVal oConnections As Connections) As Boolean

        Dim IsConnected As Boolean = False

        Dim Trans As Transaction = oDoc.Database.TransactionManager.StartTransaction


        Dim oPt3dCollection As New Point3dCollection
        Dim oCirc As Circle = Nothing

        Try
            Dim oPoint As Point3d

            ' The port's position is in the symbol definition's coordinates, so the symbol's
            ' BlockTransform maps it into world space, where terminators lie.
            oPoint = PortBlockRef.Position.TransformBy(SymbolBlk.BlockTransform)

            ' This circle of radius 0.01 acts as a point probe, so IntersectWith can find
            ' terminators drawn across the port.
            oCirc = New Circle(oPoint, Vector3d.ZAxis, 0.01)

            For Each oConn As Connection In oConnections.Connections
                If (oConn.EndConnectedToPortID.Equals(PortBlockRef.ObjectId) _
                    And oConn.EndConnectedToSymbolID = SymbolBlk.ObjectId) Then
                    IsConnected = True
                    Exit For
                ElseIf (oConn.StartConnectedToPortID = PortBlockRef.ObjectId And oConn.StartConnectedToSymbolID = SymbolBlk.ObjectId) Then
                    IsConnected = True
                    Exit For
                End If

            Next

            If IsConnected = False Then
                ' The terminator IDs are gathered only once and then reused by later calls.
                ' Terminators added to the drawing afterwards are not seen until TerminatorsID is
                ' reset to Nothing.
                If TerminatorsID Is Nothing Then
                    TerminatorsID = New ObjectIdCollection
                    Dim arrFilterList(0) As TypedValue
                    arrFilterList.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawTerminator"), 0) ''' only blocks have xdata
                    Dim oSelectionFilter As New SelectionFilter(arrFilterList)
                    Dim objSS As PromptSelectionResult
                    objSS = oDoc.Editor.SelectAll(oSelectionFilter)
                    ' Value is Nothing when nothing matches the filter, which leaves the cache
                    ' empty but no longer Nothing.
                    Dim oSS As SelectionSet = objSS.Value
                    If Not oSS Is Nothing Then
                        Dim ssObjs As ObjectId() = oSS.GetObjectIds()
                        For Each ssObj As ObjectId In ssObjs
                            TerminatorsID.Add(ssObj)
                        Next
                    End If
                End If

                For Each TerminatorId As ObjectId In TerminatorsID
                    Dim oTermRef As BlockReference = Trans.GetObject(TerminatorId, OpenMode.ForRead)

                    ' oPt3dCollection is never cleared, which only works because the loop exits at
                    ' the first hit.
                    oTermRef.IntersectWith(oCirc, Intersect.OnBothOperands, oPt3dCollection, IntPtr.Zero, IntPtr.Zero)

                    If oPt3dCollection.Count > 0 Then
                        IsConnected = True
                        Exit For
                    End If
                Next
            End If
            Trans.Commit()
        Catch ex As System.Exception
            Trans.Abort()
        Finally
            If Not oCirc Is Nothing Then oCirc.Dispose()
            Trans.Dispose()
        End Try
        Return IsConnected
    End Function

    ''' <summary>
    ''' Compares blkRef1's best-fit extents with every non-envelope entity in BlkRefCollection other
    ''' than itself. It returns True at the first one that ISStackedSymbol judges stacked.
    ''' </summary>
    Private Function IsSymbolStacked1(ByVal blkRef1 As BlockReference, ByVal oTolerance As Double) As Boolean
        Dim StackedSymbolsColl As Collection = New Collection
        Dim max1(1) As Double
        Dim min1(1) As Double
        Dim max2(1) As Double
        Dim min2(1) As Double
        Dim blkRef2 As BlockReference

        Dim oCollectionColl As Collection = New Collection


        Dim Trans As Transaction = oDoc.Database.TransactionManager.StartOpenCloseTransaction
        Try

            If Not StackedSymbolsColl.Contains(blkRef1.ObjectId.ToString) Then
                Dim Extents As Extents3d = blkRef1.GeometryExtentsBestFit

                max1(0) = Extents.MaxPoint.X
                max1(1) = Extents.MaxPoint.Y
                min1(0) = Extents.MinPoint.X
                min1(1) = Extents.MinPoint.Y

                ' Each entity is assigned to a BlockReference without a cast check, relying on
                ' Option Strict Off. An entity of another type would throw here, and the Finally
                ' block would still dispose the transaction.
                For Each oEnt As Entity In BlkRefCollection
                    If Not oSymbolproperty.IsEnvelope(oEnt) Then
                        blkRef2 = oEnt
                        If Not blkRef1.ObjectId = blkRef2.ObjectId Then
                            If Not StackedSymbolsColl.Contains(blkRef2.ObjectId.ToString) Then

                                Dim Extents2 As Extents3d = blkRef2.GeometryExtentsBestFit

                                max2(0) = Extents2.MaxPoint.X
                                max2(1) = Extents2.MaxPoint.Y
                                min2(0) = Extents2.MinPoint.X
                                min2(1) = Extents2.MinPoint.Y

                                Dim oStacked As Boolean

                                oStacked = ISStackedSymbol(max1, min1, max2, min2, oTolerance)
                                If oStacked = True Then
                                    StackedSymbolsColl.Add(blkRef2, blkRef2.ObjectId.ToString, Nothing, Nothing)
                                    ' Returning here skips Commit. The Finally block still
                                    ' disposes the transaction.
                                    Return True
                                End If
                            End If
                        End If
                    End If
                Next

            End If
            Trans.Commit()
        Finally
            If Not Trans Is Nothing Then Trans.Dispose()
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Arrays hold X at index 0 and Y at index 1. Two boxes count as stacked if they share a column
    ''' and touch vertically, or share a row and touch horizontally, within Tolerance.
    ''' </summary>
    Private Function ISStackedSymbol(ByVal max1Ext As Double(), ByVal min1Ext As Double(), ByVal max2Ext As Double(), ByVal min2Ext As Double(), ByVal Tolerance As Double) As Boolean

        Dim Tolerance1 As Double
        Dim Tolerance2 As Double


        ' Each alignment tolerance is 20% of the larger of the two boxes' sizes on that axis. For
        ' widths of 10 and 9.5, Tolerance1 = 2.
        Tolerance1 = (max1Ext(0) - min1Ext(0)) * 0.2
        If (Tolerance1 < (max2Ext(0) - min2Ext(0)) * 0.2) Then Tolerance1 = (max2Ext(0) - min2Ext(0)) * 0.2

        Tolerance2 = (max1Ext(1) - min1Ext(1)) * 0.2
        If (Tolerance2 < (max2Ext(1) - min2Ext(1)) * 0.2) Then Tolerance2 = (max2Ext(1) - min2Ext(1)) * 0.2

        ' Column case: box1 spans x 0..10 and y 0..5, and box2 spans x 1..10.5 and y 5.05..9. The
        ' left edges differ by 1 and the right edges by 0.5, both under 2. The gap |5 - 5.05| =
        ' 0.05 is then below a Tolerance of 0.1, so the result is True.
        If Math.Abs(min1Ext(0) - min2Ext(0)) < Tolerance1 And Math.Abs(max1Ext(0) - max2Ext(0)) < Tolerance1 Then

            If Math.Abs(min1Ext(1) - max2Ext(1)) < Tolerance Then Return True
            If Math.Abs(max1Ext(1) - min2Ext(1)) < Tolerance Then Return True

        Else

            If Math.Abs(max1Ext(1) - max2Ext(1)) < Tolerance2 And Math.Abs(min1Ext(1) - min2Ext(1)) < Tolerance2 Then

                If Math.Abs(max1Ext(0) - min2Ext(0)) < Tolerance Then Return True
                If Math.Abs(min1Ext(0) - max2Ext(0)) < Tolerance Then Return True

            End If
        End If

        Return False
        
    End Function

    ''' <summary>
    ''' Holds a symbol's world XY extents, its handle as text, its component type and group, and its
    ''' item ID.
    ''' </summary>
    Private Structure AlignmentBoxData
        Dim XMax As Double
        Dim YMax As Double
        Dim XMin As Double
        Dim YMin As Double
        Dim ShapeHandle As String
        Dim ComponentType As String
        Dim ComponentGroup As String
        Dim ItemID As String
    End Structure

    ''' <summary>
    ''' Appends one AlignmentBoxData for the block to SymbolBoundingBoxColl. Any exception, such as
    ''' one from GeometryExtentsBestFit, is swallowed, and the block is then left out.
    ''' </summary>
    Private Sub AddAligmentBoxData(ByVal oEntity As BlockReference)
        Try
            Dim Rotation As Double
            Dim Extents As Extents3d
            Dim oAlignmentBox As AlignmentBoxData

            Rotation = oEntity.Rotation

            If Rotation <> 0 Then Rotation = Math.PI / Rotation

            Extents = oEntity.GeometryExtentsBestFit

            Dim max As Point3d = Extents.MaxPoint
            Dim min As Point3d = Extents.MinPoint
            Dim oWidth As Double = max.X - min.X
            Dim oLength As Double = max.Y - min.Y

            oAlignmentBox.XMax = max.X
            oAlignmentBox.XMin = min.X
            oAlignmentBox.YMax = max.Y
            oAlignmentBox.YMin = min.Y
            oAlignmentBox.ShapeHandle = oEntity.ObjectId.Handle.ToString
            oAlignmentBox.ItemID = oSymbolproperty.GetItemID(oEntity.ObjectId)

            oAlignmentBox.ComponentType = oSymbolproperty.GetComponentType(oEntity)
            oAlignmentBox.ComponentGroup = oSymbolproperty.GetComponentTypeGroup(oEntity)

            ' An empty group falls back to the component type, so every entry has a group value to
            ' sort or match on.
            If oAlignmentBox.ComponentGroup = String.Empty Then oAlignmentBox.ComponentGroup = oAlignmentBox.ComponentType

            SymbolBoundingBoxColl.Add(oAlignmentBox)

            oAlignmentBox = Nothing

        Catch ex As System.Exception

        End Try

    End Sub


    ''' <summary>
    ''' A non-null long transaction for oDoc means a reference or in-place edit is active in that
    ''' document.
    ''' </summary>
    Private Function IsRefEditMode() As Boolean

        If (Autodesk.AutoCAD.ApplicationServices.Core.Application.LongTransactionManager.CurrentLongTransactionFor(oDoc).IsNull = False) Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Values are explicit and start at 1, so no error kind equals 0, the default of an unset
    ''' ErrorType.
    ''' </summary>
    Public Enum ErrorType
        NetListError = 1
        ComponentDataMissingError = 2
        ItemIDMissingError = 3
        DuplicateItemIDError = 4
        ItemNotIncludedInPartListError = 5
        OverlappingConnectionsError = 6
        PortTypeError = 7
        ConnectionTypeError = 8
        HangingConnectionsError = 9
        SelfCrossingConnectionsError = 10
        MultipleConnectionInOnePortError = 11
    End Enum


End Class
