' Checks the connection lines of a schematic drawing and collects error text per object for the
' report routines. CreateReport resets the error containers, runs the component and port checks
' and then the connection checks, and finally passes the dictionaries to the report methods. The
' connection check reads every connection from the document and skips near-zero-length lines. It
' records hanging, self-crossing, type-mismatched and overlapping lines in ErrorDict, keyed by the
' line's handle value, and appends further messages after a comma. Along the way it strikes every
' port reached by a connection end out of SymbolPortHandle, and the geometry helpers compare
' polyline segments pairwise using points rounded to four decimals.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports acAp = Autodesk.AutoCAD.ApplicationServices.Application
Imports acApDoc = Autodesk.AutoCAD.ApplicationServices
Imports acBlkTblRec = Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
Imports acDbXrecDat = Autodesk.AutoCAD.DatabaseServices.ResultBuffer
Imports acDbXrecDatTypVal = Autodesk.AutoCAD.DatabaseServices.TypeValue
Imports acDlg = Autodesk.AutoCAD.Windows
Imports acWinApp = Autodesk.AutoCAD.Windows.Application
Imports AcSm = Autodesk.AutoCAD.Internal
Imports System.Math
Imports HyDrawCAD_Connections
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_ObjectsManager
Imports Autodesk.AutoCAD
Imports RenneRo

Partial Public Class SchematicCheck
    Inherits System.Windows.Forms.Form

    Dim IssuesFound As Boolean = False

    ''' <summary>
    ''' Stores the resource manager in the shared oResManager. Every message and connection type
    ''' name in this file comes from oResManager.GetString, so it has to be set before CreateReport
    ''' runs.
    ''' </summary>
    Public Shared Sub FillResourceManger(ByVal ResManager As ResManager)
        oResManager = ResManager
    End Sub
    Private WithEvents mvarComponent As Object

    Dim Logviewd As Boolean = False
    ''----To remove dublicate error message if its appear again in another component or port
    Dim CompNamesCol As New Collection
    Dim EnvNamesCol As New Collection
    ''' <summary>
    ''' Keys are the port handle value and the symbol handle value joined by "&amp;", for example
    ''' "120&amp;98". CheckForConnectionErrors removes each key that a kept connection end reaches.
    ''' </summary>
    Dim SymbolPortHandle As New Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' These three per-category dictionaries are recreated by CreateReport and handed to
    ''' PortsReport, ComponentReport and EnvelopeReport respectively.
    ''' </summary>
    Dim PortsErrorDict As New Dictionary(Of String, String)
    Dim ComponentErrorDict As New Dictionary(Of String, String)
    Dim EnvelopeErrorDict As New Dictionary(Of String, String)
    Dim visitedPortsColl As New Collection

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Creates the form on the first call only. While myInstance is set, every later call returns
    ''' Nothing, so callers must test the result before using it.
    ''' </summary>
    Public Shared Function GetInstance() As SchematicCheck
        If myInstance Is Nothing Then
            myInstance = New SchematicCheck()
            Return myInstance
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Change Dimension a cording to Screan DPI
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <param name="CurrentForm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As Form) As Double
        ' An AutoCAD runtime exception is swallowed and leaves the return value at the Double
        ' default of 0.
        Try
            If CurrentForm IsNot Nothing Then
                Dim oGraphics As Graphics = CurrentForm.CreateGraphics
                ' The factor is relative to 96 DPI: at 144 DPI the scale is 1.5, so a value of 10
                ' becomes 15.
                Dim scale As Double = oGraphics.DpiX / 96
                ChangeDimValueAccordingToDPI = Value * scale
                oGraphics.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function

    Private Sub CreateReport()

        Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(oDoc)
        ' All result containers are recreated on each run so a second report starts empty;
        ' SymbolPortHandle is not reset here.
        ErrorDict = New Dictionary(Of String, String)
        PortsErrorDict = New Dictionary(Of String, String)
        ComponentErrorDict = New Dictionary(Of String, String)
        EnvelopeErrorDict = New Dictionary(Of String, String)
        SymbolBoundingBoxColl = New Collection
        'To check for any component or port error.
        CheckForComponentAndPortErrors(oSettings)

        'To check for any connection error.
        CheckForConnectionErrors(oSettings)

        ' The report calls come after both checks because they only read what the checks have
        ' stored.
        PortsReport(PortsErrorDict)
        ComponentReport(ComponentErrorDict)
        EnvelopeReport(EnvelopeErrorDict)
        ConnectionReport()
    End Sub
    Private Sub CheckForConnectionErrors(ByVal drgSettig As HyDrawCAD2021_Utility.Settings)
        Dim ErrorString As String = String.Empty
        Dim ProcessTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim conId As Integer
        Dim connected_Obj_Lst() As ObjectId
        Dim objColl As ObjectIdCollection
        ' Nothing in this method runs unless the ChkConnections box is ticked.
        If ChkConnections.Checked = True Then
            objColl = New ObjectIdCollection
            oConnections = New HyDrawCAD_Connections.Connections(oDoc)
            oConnections.ReadConnections(objCollection)
            connected_Obj_Lst = Nothing
            conId = 0
            For Each Conn As HyDrawCAD_Connections.Connection In oConnections.Connections.Values
                '-------to remove zero length 
                If Not IsZeroLength(Conn) Then

                    objColl.Add(Conn.ObjectId)
                    ' The array grows by one slot per kept connection, so conId always equals its
                    ' length. It stays Nothing when every connection is skipped, which is why the
                    ' overlap pass tests it for Nothing.
                    ReDim Preserve connected_Obj_Lst(conId)
                    connected_Obj_Lst(conId) = Conn.ObjectId
                    conId = conId + 1
                    ''-----To check if connection Hanging Connection
                    If IsHangingConnection(Conn) = True Then
                        ' The Long handle value is turned into the String key, e.g. handle value
                        ' 675 gives key "675". A second message for the same line is appended
                        ' after a comma instead of adding a new entry.
                        If (Not ErrorDict.ContainsKey(Conn.ObjectId.Handle.Value)) Then
                            ErrorDict.Add(Conn.ObjectId.Handle.Value, oResManager.GetString("HangingConnection"))
                        Else
                            ErrorString = ErrorDict.Item(Conn.ObjectId.Handle.Value)
                            ErrorDict.Item(Conn.ObjectId.Handle.Value) = ErrorString + "," + oResManager.GetString("HangingConnection")
                        End If
                    End If

                    Dim GeometryColl As New Point3dCollection
                    ''-----To check if connection is self crossing
                    IntersectWith(Conn.ObjectId, GeometryColl)
                    ' IntersectWith leaves only crossings that lie away from the segment
                    ' endpoints, so any point left means the polyline crosses itself.
                    If GeometryColl.Count > 0 Then
                        If (Not ErrorDict.ContainsKey(Conn.ObjectId.Handle.Value)) Then
                            ErrorDict.Add(Conn.ObjectId.Handle.Value, oResManager.GetString("SelfCrossingConnection"))
                        Else
                            ErrorString = ErrorDict.Item(Conn.ObjectId.Handle.Value)
                            ErrorDict.Item(Conn.ObjectId.Handle.Value) = ErrorString + "," + oResManager.GetString("SelfCrossingConnection")
                        End If
                    End If

                    '---to remove the connected port-----
                    If SymbolPortHandle.ContainsKey(Conn.StartConnectedToPortID.Handle.Value.ToString + "&" + Conn.StartConnectedToSymbolID.Handle.Value.ToString) Then
                        SymbolPortHandle.Remove(Conn.StartConnectedToPortID.Handle.Value.ToString + "&" + Conn.StartConnectedToSymbolID.Handle.Value.ToString)
                    End If

                    If SymbolPortHandle.ContainsKey(Conn.EndConnectedToPortID.Handle.Value.ToString + "&" + Conn.EndConnectedToSymbolID.Handle.Value.ToString) Then
                        SymbolPortHandle.Remove(Conn.EndConnectedToPortID.Handle.Value.ToString + "&" + Conn.EndConnectedToSymbolID.Handle.Value.ToString)
                    End If
                End If
            Next
            ' These run after the loop, so SymbolPortHandle already holds only the ports no kept
            ' connection reached.
            CheckFormultipleConnectioninOnePort(oConnections)

            CheckConnectionTypes(oConnections)
            CheckUnconnectedSymbolPort(oConnections)
            ProcessTrans = oDoc.Database.TransactionManager.StartTransaction
            Try
                If Not connected_Obj_Lst Is Nothing Then
                    Dim Ent As Entity
                    For connId = 0 To connected_Obj_Lst.Length - 1
                        Ent = ProcessTrans.GetObject(connected_Obj_Lst(connId), OpenMode.ForRead)

                        ' Each kept line is tested against objColl, the set of all kept lines,
                        ' inside one read transaction shared by every test.
                        If CheckForOverlappingConnections(Ent, objColl, ProcessTrans, drgSettig) = True Then
                            If (Not ErrorDict.ContainsKey(Ent.ObjectId.Handle.Value)) Then
                                ErrorDict.Add(Ent.ObjectId.Handle.Value, oResManager.GetString("OverlappingConnection"))
                            Else
                                ErrorString = ErrorDict.Item(Ent.ObjectId.Handle.Value)
                                ErrorDict.Item(Ent.ObjectId.Handle.Value) = ErrorString + "," + oResManager.GetString("OverlappingConnection")
                            End If

                        End If
                    Next
                End If

                ProcessTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' On an AutoCAD runtime error the message is shown and the transaction is aborted.
                ' Entries already added to ErrorDict are kept.
                MsgBox(ex.Message)
                ProcessTrans.Abort()
            Finally
                ProcessTrans.Dispose()
            End Try


        End If


    End Sub


    ''' <summary>
    ''' Stops right after removing because changing the dictionary while enumerating its Keys would
    ''' make the next loop step throw. The effect equals removing HandleKey directly.
    ''' </summary>
    Private Sub RemovetheConnectedPort(ByVal HandleKey As String)
        For Each Key In SymbolPortHandle.Keys
            If Key = HandleKey Then
                SymbolPortHandle.Remove(Key)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' A connection's type is its InternalName property from the InternalProperties set, mapped
    ''' through the connection configuration. It is compared with the type of any connection its
    ''' start or end attaches to, and a mismatch is recorded against this connection only.
    ''' </summary>
    Private Sub CheckConnectionTypes(ByVal oConnections As HyDrawCAD_Connections.Connections)
        Dim oConnProps As New HyDrawCAD_Connections.ConnectionProperties(oDoc)
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = oDoc.Database.TransactionManager.StartTransaction

            Try
                Dim oConnectionConfg As New HyDrawCAD2021_Utility.ConnectionConfig
                Dim objConnections As HyDrawCAD2021_Utility.ConnectionConfig.Connections
                objConnections = oConnectionConfg.ConnectionLines
                For Each Connection In oConnections.Connections.Values
                    Dim spConn As Autodesk.AutoCAD.DatabaseServices.Polyline = acTrans.GetObject(Connection.ObjectId, OpenMode.ForRead)

                    Dim ConnectionIName As String = oConnProps.GetPropValue(acTrans, spConn, "InternalName", "InternalProperties")

                    Dim ConnectionType1 As String = objConnections.GetConnectionType(ConnectionIName)

                    If Connection.isStartContsToConnection Then

                        Dim spConn1 As Autodesk.AutoCAD.DatabaseServices.Polyline = acTrans.GetObject(Connection.StartConnectedToConnectionID, OpenMode.ForRead)
                        Dim ConnectionIName1 As String = oConnProps.GetPropValue(acTrans, spConn1, "InternalName", "InternalProperties")

                        Dim ConnectionType2 As String = objConnections.GetConnectionType(ConnectionIName1)
                        ValidateConnectionType(ConnectionType1, ConnectionType2, Connection.ObjectId)
                        spConn1.Dispose()
                    End If

                    If Connection.isEndContsToConnection Then

                        Dim spConn2 As Autodesk.AutoCAD.DatabaseServices.Polyline = acTrans.GetObject(Connection.EndConnectedToConnectionID, OpenMode.ForRead)
                        Dim ConnectionIName2 As String = oConnProps.GetPropValue(acTrans, spConn2, "InternalName", "InternalProperties")

                        Dim ConnectionType3 As String = objConnections.GetConnectionType(ConnectionIName2)

                        ValidateConnectionType(ConnectionType1, ConnectionType3, Connection.ObjectId)
                        spConn2.Dispose()
                    End If
                    spConn.Dispose()
                Next
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

                ' Only AutoCAD runtime errors are caught. They abort the transaction and end the
                ' check for all remaining connections, without a message.
                acTrans.Abort()
            End Try
        End Using
        oConnProps = Nothing
    End Sub
    Private Sub ValidateConnectionType(ByVal ConnType1 As String, ByVal ConnType2 As String,
                                       ByVal ObjId As ObjectId)
        Dim ErrorString As String = String.Empty
        Dim Validate As Boolean = True
        ' All comparisons are case-insensitive. If either side is the PilotType or Control type,
        ' the pair fails only when one side is Drain or Reservoir; any other partner, including
        ' the other of the two, passes.
        If ConnType1.ToUpper = oResManager.GetString("PilotType").ToUpper Or ConnType1.ToUpper = oResManager.GetString("Control").ToUpper Or
                                                                                                   ConnType2.ToUpper = oResManager.GetString("PilotType").ToUpper Or ConnType2.ToUpper = oResManager.GetString("Control").ToUpper Then
            If ConnType2.ToUpper <> ConnType1.ToUpper And ConnType2.ToUpper = oResManager.GetString("Drain").ToUpper Or ConnType1.ToUpper = oResManager.GetString("Drain").ToUpper Then
                Validate = False
            ElseIf ConnType2.ToUpper <> ConnType1.ToUpper And ConnType2.ToUpper = oResManager.GetString("Reservoir").ToUpper Or ConnType1.ToUpper = oResManager.GetString("Reservoir").ToUpper Then
                Validate = False
            End If

        ElseIf ConnType1.ToUpper = oResManager.GetString("Reservoir").ToUpper Then
            If ConnType2.ToUpper <> ConnType1.ToUpper And ConnType2.ToUpper <> oResManager.GetString("Drain").ToUpper Then
                Validate = False
            End If
        ElseIf ConnType1.ToUpper = "DRAIN" Then
            If ConnType2.ToUpper <> ConnType1.ToUpper And ConnType2.ToUpper <> oResManager.GetString("Reservoir").ToUpper Then
                Validate = False
            End If
        ElseIf ConnType2.ToUpper <> ConnType1.ToUpper Then
            Validate = False
        End If
        If Validate = False Then
            ' The message names both types in the order given, joined by the And and IsConnected
            ' resource strings. It is appended after a comma when the line already has an entry.
            ErrorString = ConnType1 + " " + oResManager.GetString("And") + " " + ConnType2 + " " + oResManager.GetString("IsConnected") + "."
            If (Not ErrorDict.ContainsKey(ObjId.Handle.Value)) Then
                ErrorDict.Add(ObjId.Handle.Value, ErrorString)
            Else
                Dim StoredError As String
                StoredError = ErrorDict.Item(ObjId.Handle.Value)
                ErrorDict.Item(ObjId.Handle.Value) = StoredError + "," + ErrorString

            End If
        End If
    End Sub
    ''' <summary>
    ''' Only the straight distance between the two endpoints is measured, so a line that returns to
    ''' its start point also counts. For example, endpoints (0,0) and (0.05,0) are 0.05 apart and
    ''' return True.
    ''' </summary>
    Private Function IsZeroLength(ByVal oConn As HyDrawCAD_Connections.Connection) As Boolean
        Dim distance As Double
        distance = oConn.StartPoint.DistanceTo(oConn.EndPoint)
        If distance < 1 / 10 Then
            Return True
        Else : Return False
        End If
    End Function
    ''' <summary>
    ''' Returns True exactly when at least one end attaches to neither a symbol nor another
    ''' connection. Start on a symbol and end on a connection gives False; start on a connection
    ''' with a free end gives True.
    ''' </summary>
    Private Function IsHangingConnection(ByVal oConn As HyDrawCAD_Connections.Connection) As Boolean
        If oConn.isStartContsToSymbol = True And oConn.isEndContsToSymbol = False And oConn.isEndContsToConnection = False Then
            Return True
        ElseIf oConn.isStartContsToSymbol = False And oConn.isEndContsToSymbol = True And oConn.isStartContsToConnection = False Then
            Return True
        ElseIf oConn.isStartContsToSymbol = False And oConn.isEndContsToSymbol = False And oConn.isStartContsToConnection = False And oConn.isEndContsToConnection = False Then
            Return True
        ElseIf oConn.isStartContsToConnection = True And oConn.isEndContsToConnection = False And oConn.isEndContsToSymbol = False Then
            Return True
        ElseIf oConn.isStartContsToConnection = False And oConn.isEndContsToConnection = True And oConn.isStartContsToSymbol = False Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Accepts only the unordered pairs PRESSURE and PILOT, PILOT and SUCTION, TANK and DRAIN, and
    ''' TANK and PILOT, ignoring case. Two ports of the same type, such as PILOT and PILOT, return
    ''' False.
    ''' </summary>
    Private Function IfValidPorts(ByVal StartPortConnectionType As String, ByVal EndPortConnectionType As String) As Boolean
        If StartPortConnectionType.ToUpper = "PRESSURE" And EndPortConnectionType.ToUpper = "PILOT" _
            Or StartPortConnectionType.ToUpper = "PILOT" And EndPortConnectionType.ToUpper = "PRESSURE" Then
            Return True
        ElseIf StartPortConnectionType.ToUpper = "PILOT" And EndPortConnectionType.ToUpper = "SUCTION" _
            Or StartPortConnectionType.ToUpper = "SUCTION" And EndPortConnectionType.ToUpper = "PILOT" Then
            Return True
        ElseIf StartPortConnectionType.ToUpper = "TANK" And EndPortConnectionType.ToUpper = "DRAIN" _
            Or StartPortConnectionType.ToUpper = "DRAIN" And EndPortConnectionType.ToUpper = "TANK" Then
            Return True
        ElseIf StartPortConnectionType.ToUpper = "TANK" And EndPortConnectionType.ToUpper = "PILOT" _
                    Or StartPortConnectionType.ToUpper = "PILOT" And EndPortConnectionType.ToUpper = "TANK" Then
            Return True

        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Compares every segment of the polyline with every segment of the same polyline, itself
    ''' included, passing each pair and oPointColl to IntersectWith_seg1. The caller reads a
    ''' non-empty collection as a self-crossing.
    ''' </summary>
    Public Sub IntersectWith(ByVal objid As ObjectId, ByRef oPointColl As Point3dCollection)
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = oDoc.Database.TransactionManager.StartTransaction
            Try

                Dim pline As Autodesk.AutoCAD.DatabaseServices.Polyline = acTrans.GetObject(objid, OpenMode.ForRead)
                ' pline1 is the same object as pline, opened a second time for the inner loop.
                Dim pline1 As Autodesk.AutoCAD.DatabaseServices.Polyline = acTrans.GetObject(objid, OpenMode.ForRead)
                Dim Point1 As Point3d
                Dim Point2 As Point3d
                Dim Point3 As Point3d
                Dim Point4 As Point3d
                For i = 0 To pline.NumberOfVertices - 2
                    Point1 = pline.GetPoint3dAt(i)
                    Point2 = pline.GetPoint3dAt(i + 1)
                    Dim seg1 As New LineSegment3d(Point1, Point2)
                    ' Segments whose length rounds to 0 are skipped. Math.Round uses banker's
                    ' rounding, so anything up to 0.5 long is ignored, while a length of 0.6
                    ' rounds to 1 and is tested.
                    If Math.Round(seg1.Length) > 0 Then
                        For j = 0 To pline1.NumberOfVertices - 2
                            Point3 = pline1.GetPoint3dAt(j)
                            Point4 = pline1.GetPoint3dAt(j + 1)
                            Dim seg2 As New LineSegment3d(Point3, Point4)
                            If Math.Round(seg2.Length) > 0 Then
                                IntersectWith_seg1(Point1, Point2, Point3, Point4, oPointColl)
                            End If
                            Dim RoundPoint As Point3d
                            ' Iterates backwards so RemoveAt does not shift unvisited items. Any
                            ' collected point, including ones from earlier pairs, that matches an
                            ' endpoint of the current two segments after rounding is dropped, so
                            ' adjacent segments meeting at their shared vertex do not count as a
                            ' crossing.
                            For k As Integer = oPointColl.Count - 1 To 0 Step -1
                                Dim pt As Point3d = oPointColl(k)
                                RoundPoint = ReturnRoundPoint(pt)
                                If RoundPoint = ReturnRoundPoint(Point1) Or RoundPoint = ReturnRoundPoint(Point2) Or
                                    RoundPoint = ReturnRoundPoint(Point3) Or RoundPoint = ReturnRoundPoint(Point4) Then
                                    oPointColl.RemoveAt(k)
                                End If
                            Next

                        Next
                    End If
                Next

                ' Both tests must match, so a point is removed here only when the polyline's start
                ' and end round to the same point and the point sits there.
                For m As Integer = oPointColl.Count - 1 To 0 Step -1
                    Dim Pt As Point3d = oPointColl(m)
                    If ReturnRoundPoint(Pt) = ReturnRoundPoint(pline.StartPoint) And ReturnRoundPoint(Pt) = ReturnRoundPoint(pline.EndPoint) Then

                        oPointColl.RemoveAt(m)
                    End If

                Next

                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

                acTrans.Abort()

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Rounds X and Y to four decimals and drops Z, so points compare equal in plan. For example,
    ''' (1.23456, 2.00004, 5) becomes (1.2346, 2, 0).
    ''' </summary>
    Private Function ReturnRoundPoint(ByVal oPoint As Point3d) As Point3d
        Dim PointX As Double
        Dim PointY As Double
        PointX = Math.Round(oPoint.X, 4)
        PointY = Math.Round(oPoint.Y, 4)

        ReturnRoundPoint = New Point3d(PointX, PointY, 0)
    End Function
End Class
