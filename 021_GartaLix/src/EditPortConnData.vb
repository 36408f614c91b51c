' Lets the user view and edit the operating flow and pressure of each port inside an AutoCAD
' symbol block, and writes them back to the drawing as extended data. On load, the form resolves
' the active document, checks that the symbol is a port symbol, and walks the symbol's block
' definition. Each nested PORT block that carries a PORT_NAME attribute becomes a Port item in
' listPorts. Text box and checkbox edits are copied onto the selected Port items. OK then writes
' each port's flow and pressure into the PortOpParams xdata of its name attribute, after
' registering that application name in the drawing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_InsertSymbol.modInsertSymbol
Imports HyDrawSystem
Imports HyDrawSystem.BaseObjDetail
Imports HyDrawSystem.Utilities
Imports RenneRo
Imports HyDrawCAD2021_Utility
Imports Autodesk.AutoCAD.Geometry

Public Class EditPortConnData
    ''' <summary>
    ''' Shared across all instances; SetResourceManager must be called before any instance is
    ''' constructed, because the constructor and several messages read it.
    ''' </summary>
    Private Shared resManager As ResManager
    Private LengthUnits As String

    Private oObject As Object
    ''' <summary>
    ''' Block names and attribute tags are upper-cased before comparison, so these constants must
    ''' stay upper case for the matches to succeed.
    ''' </summary>
    Private Const SymbolPortBlockName As String = "PORT"
    Private Const SymbolPortNameTag As String = "PORT_NAME"
    ''' <summary>
    ''' Registered application name under which flow and pressure are stored; reading and writing
    ''' both rely on flow being the first ASCII string and pressure the second.
    ''' </summary>
    Private Const PortOpPramAppName As String = "PortOpParams"
    Private mvarSymbolShape As BlockReference
    Private oSymProp As HyDrawCAD_InsertSymbol.SymbolProperty
    Private CurntUnitType As Utilities.EnumUnitType = EnumUnitType.Imperial
    Private IsPortSymbol As Boolean = False
    Private mvarDesignData As DesignData
    ''' <summary>
    ''' Raised while listPorts_SelectedIndexChanged fills the controls, so
    ''' ChkConnSize_CheckedChanged does not copy those programmatic values back onto the ports.
    ''' </summary>
    Private PopulatingData As Boolean = False
    ''' <summary>
    ''' Assigned only in the Load handler; every method that locks or opens the drawing depends on
    ''' Load having run first.
    ''' </summary>
    Private acDoc As Document

    Public Shared Sub SetResourceManager(oResourceManager As ResManager)
        EditPortConnData.resManager = oResourceManager
    End Sub

    Sub New(ByRef CompObject As Object, PortShape As Entity, UnitType As EnumUnitType)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CurntUnitType = UnitType
        Me.oObject = CompObject

        Me.mvarSymbolShape = PortShape
        ' CompObject is typed Object, so DesignData is resolved by late binding and only needs to
        ' exist at run time; it supplies default flow and pressure for ports that carry no xdata.
        mvarDesignData = CompObject.DesignData

        Call resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Call SavePortData()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills listPorts from the symbol and returns False, after telling the user, when no port was
    ''' found. It reads only, so the transaction is committed without changes. An exception aborts
    ''' it but keeps any ports already added to the list.
    ''' </summary>
    Private Function PopulatePortName() As Boolean
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim oSymRef As BlockReference = acTrans.GetObject(Me.mvarSymbolShape.ObjectId, OpenMode.ForRead)
            ' Get the block table record of the symbol
            Dim acBlkTblRec As BlockTableRecord
            ' Attributes of the nested PORT blocks are reached through the symbol's definition
            ' record, not through the inserted reference itself.
            acBlkTblRec = acTrans.GetObject(oSymRef.BlockTableRecord, _
                                            OpenMode.ForRead)

            ' Step through each object in the symbol's block definition
            Dim ModelEnum As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()
            While ModelEnum.MoveNext
                Dim oEntRef As DBObject = acTrans.GetObject(ModelEnum.Current, OpenMode.ForRead)

                If TypeOf oEntRef Is BlockReference Then
                    Dim oBlkRef As BlockReference
                    oBlkRef = oEntRef
                    ' Case-insensitive match, so a nested block named "port" or "Port" is also
                    ' treated as a port.
                    If oBlkRef.Name.ToUpperInvariant = SymbolPortBlockName Then
                        Dim PortCol = New Collection
                        Dim attCol As AttributeCollection = oBlkRef.AttributeCollection
                        For Each objID In attCol
                            Dim acAttRef As AttributeReference = acTrans.GetObject(CType(objID, ObjectId), OpenMode.ForRead)
                            If acAttRef.Tag.ToUpperInvariant = SymbolPortNameTag Then
                                Dim InternalName As String = String.Empty
                                Dim DisplayName As String = String.Empty
                                ' The fourth argument receives GetPortNameOfShape's internal-name
                                ' output: the main name from DualPortName xdata, or the attribute
                                ' text when there is none. That value becomes the duplicate key
                                ' below. The two locals start empty, so a failure inside the call
                                ' leaves the key empty and the port is skipped.
                                GetPortNameOfShape(acTrans, acAttRef, InternalName, DisplayName)

                                Dim oPort As New Port(acAttRef.TextString)
                                oPort.PortNameShape = oBlkRef
                                Dim xdata = acAttRef.GetXDataForApplication(PortOpPramAppName)
                                If Not xdata Is Nothing Then
                                    Dim i As Integer = 0
                                    ' The application-name entry has code 1001 and is skipped by
                                    ' the ASCII-string test. The first string becomes MaxFlow and
                                    ' every later string overwrites MaxPressure, so with three
                                    ' strings the last one wins.
                                    For Each item As TypedValue In xdata
                                        ' Throw out the AppID from the list
                                        If (item.TypeCode = DxfCode.ExtendedDataAsciiString) Then

                                            If i = 0 Then
                                                oPort.MaxFlow = CStr(item.Value)
                                            Else
                                                oPort.MaxPressure = CStr(item.Value)
                                            End If
                                            i += 1
                                        End If
                                    Next
                                Else
                                    'If NOt Xdata available then Show DEsign Flow Value
                                    If Me.mvarDesignData.PropertyExists("DesignFlow") Then
                                        oPort.MaxFlow = Me.mvarDesignData.Item("DesignFlow").Value
                                    End If
                                    If Me.mvarDesignData.PropertyExists("DesignPressure") Then
                                        oPort.MaxPressure = Me.mvarDesignData.Item("DesignPressure").Value
                                    End If
                                End If
                                If Not DisplayName = String.Empty Then
                                    ' Two PORT blocks with the same key show only the first one.
                                    ' The set is an instance field, so keys seen in an earlier
                                    ' call still suppress ports.
                                    If Not hash.Contains(DisplayName) Then
                                        Me.listPorts.Items.Add(oPort)
                                        hash.Add(DisplayName)
                                    End If
                                End If
                                oPort = Nothing
                                ' Only the first PORT_NAME attribute of each PORT block is used.
                                Exit For

                            End If
                        Next
                    End If
                End If
            End While
            acTrans.Commit()
        Catch ex As Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        If listPorts.Items.Count = 0 Then
            MsgBox(resManager.GetString("NoPortInTheSelectedSymbol"), MsgBoxStyle.OkOnly, Me.Text)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Duplicate-key set used by PopulatePortName; it is never cleared.
    ''' </summary>
    Dim hash As New HashSet(Of String)
    Private Sub TxtMaxFlow_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtMaxFlow.Validating
        ' An empty entry is accepted and clears MaxFlow on every selected port. Non-numeric text
        ' leaves the ports unchanged without cancelling validation, so focus can still move away.
        If TxtMaxFlow.Text.Trim = "" Then
        Else
            If Not IsNumeric(TxtMaxFlow.Text.Trim) Then
                Exit Sub
            End If
        End If
        ' With several ports selected, one typed value is applied to all of them.
        For i As Integer = 0 To listPorts.SelectedItems.Count - 1
            listPorts.SelectedItems(i).MaxFlow = TxtMaxFlow.Text.Trim
        Next
    End Sub

    Private Sub txtPressure_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtPressure.Validating
        ' Same rule as the flow box: blank clears, numeric is copied, and anything else is
        ' ignored.
        If TxtPressure.Text.Trim = "" Then
        Else
            If Not IsNumeric(TxtPressure.Text.Trim) Then
                Exit Sub
            End If
        End If
        For i As Integer = 0 To listPorts.SelectedItems.Count - 1
            listPorts.SelectedItems(i).MaxPressure = TxtPressure.Text.Trim
        Next
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    Private Sub listPorts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles listPorts.SelectedIndexChanged
        PopulatingData = True
        If Me.listPorts.SelectedItem IsNot Nothing Then

            ' A single selection shows that port's values directly.
            If listPorts.SelectedItems.Count = 1 Then
                Dim SPort As Port = listPorts.SelectedItem
                TxtMaxFlow.Text = SPort.MaxFlow
                TxtPressure.Text = SPort.MaxPressure
                TxtConnSize.Text = SPort.ConnectionSize
                ChkConnSize.Checked = SPort.IsConnectionSizeVisible

            Else
                ' With a multi-selection, each box shows the first port's value only if every
                ' selected port shares it. Otherwise it is blanked; for example, flows "10", "10",
                ' "12" give an empty box.
                TxtMaxFlow.Text = listPorts.SelectedItems(0).MaxFlow
                For i As Integer = 0 To listPorts.SelectedItems.Count - 1
                    If TxtMaxFlow.Text <> listPorts.SelectedItems(i).MaxFlow Then
                        TxtMaxFlow.Text = String.Empty
                        Exit For
                    End If
                Next

                TxtPressure.Text = listPorts.SelectedItems(0).MaxPressure
                For i As Integer = 0 To listPorts.SelectedItems.Count - 1
                    If TxtPressure.Text <> listPorts.SelectedItems(i).MaxPressure Then
                        TxtPressure.Text = String.Empty
                        Exit For
                    End If
                Next

                TxtConnSize.Text = listPorts.SelectedItems(0).ConnectionSize
                For i As Integer = 0 To listPorts.SelectedItems.Count - 1
                    If TxtConnSize.Text <> listPorts.SelectedItems(i).ConnectionSize Then
                        TxtConnSize.Text = String.Empty
                        Exit For
                    End If
                Next


                ' The checkbox shows True only when all selected ports are visible-sized; any mix
                ' unchecks it.
                ChkConnSize.Checked = listPorts.SelectedItems(0).IsConnectionSizeVisible
                For i As Integer = 0 To listPorts.SelectedItems.Count - 1
                    If ChkConnSize.Checked <> listPorts.SelectedItems(i).IsConnectionSizeVisible Then
                        ChkConnSize.Checked = False
                        Exit For
                    End If
                Next
            End If

            TxtMaxFlow.Enabled = True
            TxtPressure.Enabled = True
            TxtConnSize.Enabled = True
            ChkConnSize.Enabled = True
        Else
            TxtMaxFlow.Text = String.Empty
            TxtPressure.Text = String.Empty
            TxtConnSize.Text = String.Empty
            ChkConnSize.Checked = False

            TxtMaxFlow.Enabled = False
            TxtPressure.Enabled = False
            TxtConnSize.Enabled = False
            ChkConnSize.Enabled = False
        End If

        PopulatingData = False
    End Sub
    ''' <summary>
    ''' Writes flow and pressure of every listed port, not just the selected ones, back to the
    ''' drawing.
    ''' </summary>
    Private Sub SavePortData()
        Dim Setting As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(Application.DocumentManager.MdiActiveDocument)
        Dim TextSizeString As String = Setting.DisplayTextSizeWithUnitString
        Dim adLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        adLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim acTrans As Transaction
            ' AddXData and AddXDataApp start their transactions while this one is open, so they
            ' nest inside it. If an exception aborts this transaction, xdata already written for
            ' earlier ports in the loop is rolled back too.
            acTrans = acDoc.Database.TransactionManager.StartTransaction()

            Try
                For Each itm As Port In listPorts.Items
                    Dim PortNameLabelShape As Entity = itm.PortNameShape
                    Dim PortNameBlockRefShape As BlockReference = acTrans.GetObject(PortNameLabelShape.ObjectId, OpenMode.ForRead)
                    If PortNameBlockRefShape.Name.ToUpperInvariant = SymbolPortBlockName Then
                        Dim PortCol = New Collection
                        Dim attCol As AttributeCollection = PortNameBlockRefShape.AttributeCollection
                        For Each objID In attCol
                            Dim acAttRef As AttributeReference = acTrans.GetObject(CType(objID, ObjectId), OpenMode.ForRead)
                            If acAttRef.Tag.ToUpperInvariant = SymbolPortNameTag Then
                                ' A port is matched back to its attribute by comparing PortName
                                ' with the attribute text, which is the text the Port was
                                ' constructed from in PopulatePortName.
                                If itm.PortName = acAttRef.TextString Then
                                    PortNameBlockRefShape.UpgradeOpen()
                                    Dim DisplayValue = New ResultBuffer
                                    'Set the port operating parameters data into the XDATA of EACH port Name Attribute Reference
                                    DisplayValue.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, PortOpPramAppName))
                                    DisplayValue.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, itm.MaxFlow))
                                    DisplayValue.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, itm.MaxPressure))
                                    ' Attribute-level xdata, so each port of a multi-port symbol
                                    ' keeps its own values.
                                    Me.AddXData(acAttRef.ObjectId, DisplayValue)
                                End If
                            End If
                        Next
                    End If
                Next
                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
            Finally
                acTrans.Dispose()
            End Try

        Finally
            If Not adLock Is Nothing Then
                adLock.Dispose()
            End If

        End Try
        Setting = Nothing
    End Sub

    ''' <summary>
    ''' Assigns the given result buffer as the entity's xdata in its own transaction and lock.
    ''' Exceptions abort that transaction silently, so a failed write is not reported to the caller.
    ''' </summary>
    Sub AddXData(ByVal EntityID As ObjectId, ByVal BufferIn As ResultBuffer)

        ' AutoCAD rejects xdata whose application name is not in the RegApp table, so registration
        ' must come before the XData assignment.
        AddXDataApp()

        'Lock the document
        Dim adLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        adLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        'Start the transaction
        Dim acTrans As Transaction
        acTrans = acDoc.Database.TransactionManager.StartTransaction()
        Try
            'Get the entity for writing
            Dim objOLEBlockRefernce As Entity = acTrans.GetObject(EntityID, OpenMode.ForWrite)
            'Replace the XData of the entity with the given buffer
            objOLEBlockRefernce.XData = BufferIn
            'Commit the changes
            acTrans.Commit()
        Catch ex As Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()

            'Unlock the document
            adLock.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Adds PortOpParams to the RegApp table only if it is missing, so calling this once per port
    ''' is harmless. GetObject on the table id uses the current top transaction.
    ''' </summary>
    Sub AddXDataApp()
        'Lock the document
        Dim adLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        adLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        'Start the transaction
        Dim acTrans As Transaction
        acTrans = acDoc.Database.TransactionManager.StartTransaction()

        Try
            'Register the port parameters application in the regapp table
            Dim acRegTable As RegAppTable = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
            Dim acRegTableRcd As RegAppTableRecord
            If Not acRegTable.Has(PortOpPramAppName) Then
                acRegTableRcd = New RegAppTableRecord
                acRegTableRcd.Name = PortOpPramAppName
                acRegTable.Add(acRegTableRcd)
                ' A new record must also be handed to the transaction, or it is not committed with
                ' it.
                acTrans.AddNewlyCreatedDBObject(acRegTableRcd, True)
            End If
            acTrans.Commit()
        Catch ex As Exception
            'If there is an error abort the transaction 
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            'Unlock the document
            adLock.Dispose()
        End Try
    End Sub

    Private Sub EditPortConnData_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.oSymProp = Nothing
    End Sub

    Private Sub EditPortConnData_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Must run before PopulatePortName and the save path, which all use acDoc.
        acDoc = Application.DocumentManager.MdiActiveDocument()
        Me.oSymProp = New HyDrawCAD_InsertSymbol.SymbolProperty(Application.DocumentManager.MdiActiveDocument())

        If Me.oSymProp.IsPortSymbol(Me.mvarSymbolShape) = True Then
            IsPortSymbol = True
            ' Close is requested when no port is found, but the rest of this handler still runs
            ' and fills the unit labels.
            If Me.PopulatePortName = False Then
                Me.Close()
            End If
        Else
            IsPortSymbol = False
        End If

        Dim Setting As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(Application.DocumentManager.MdiActiveDocument)

        Dim oHyDrawUnits As New HyDrawUnits(Application.DocumentManager.MdiActiveDocument)
        Dim sPressureUnit, sFlowUnit As String

        ' Unit labels follow the drawing setting read here, while the velocity calculation uses
        ' the unit type passed to the constructor.
        If Setting.DrawingUnit = Settings.EnumUnitType.kImperial Then
            sPressureUnit = oHyDrawUnits.Categories.UnitByInternalName("Pressure").PrimaryUnitImperial
            sFlowUnit = oHyDrawUnits.Categories.UnitByInternalName("Flow").PrimaryUnitImperial
        Else
            sPressureUnit = oHyDrawUnits.Categories.UnitByInternalName("Pressure").PrimaryUnitMetric
            sFlowUnit = oHyDrawUnits.Categories.UnitByInternalName("Flow").PrimaryUnitMetric
        End If

        Dim sPressure As String
        Dim sFlow As String
        Try
            ' Any lookup failure is swallowed; a label whose display name was not resolved is left
            ' without text.
            sPressure = oHyDrawUnits.Categories.UnitByInternalName("Pressure").UnitByInternalName(sPressureUnit).DisplayName
            sFlow = oHyDrawUnits.Categories.UnitByInternalName("Flow").UnitByInternalName(sFlowUnit).DisplayName
        Catch
        End Try
        oHyDrawUnits = Nothing

        Me.LblFlowUnit.Text = sFlow
        Me.LblPressureUnit.Text = sPressure
        Setting = Nothing
    End Sub

    ''' <summary>
    ''' Copies the checkbox state to every selected port, except while the selection handler is
    ''' filling the controls.
    ''' </summary>
    Private Sub ChkConnSize_CheckedChanged(sender As Object, e As EventArgs)
        If Me.PopulatingData = True Then
            Exit Sub
        End If
        For i As Integer = 0 To listPorts.SelectedItems.Count - 1
            listPorts.SelectedItems(i).IsConnectionSizeVisible = ChkConnSize.Checked
        Next
    End Sub
    ''' <summary>
    ''' Builds a centered DBText in model space showing PropValue at the given height. Any
    ''' exception, including those before the transaction starts, is caught by the outer Try and
    ''' ignored.
    ''' </summary>
    Private Sub AddOrUpdateDisplayText(ByVal CPoint As Port, ByVal UnitType As Settings.EnumUnitType, ByVal PortNameShape As Entity, ByVal TextSize As Double, ByVal isVisible As Boolean, PropValue As String)
        Dim TextName As String = resManager.GetString("ConnSize") & CPoint.PortName
        Try
            Dim acBlkTbl As BlockTable
            Dim acBlkTblRec As BlockTableRecord
            Dim rot As Double
            Dim sPosition As String

            Dim TextStringXGap As Double = 0D
            Dim PositionX As Double
            Dim PositionY As Double

            If Me.CurntUnitType = EnumUnitType.Imperial Then
                TextStringXGap = 0.02
            Else
                TextStringXGap = 0.5
            End If

            TextStringXGap = 0D

            Select Case sPosition.ToUpperInvariant
                Case "TOP" : rot = CDbl("90")
                Case "BOTTOM" : rot = CDbl("90")
                Case "RIGHT" : rot = CDbl("0")
                Case "LEFT" : rot = CDbl("0")
            End Select
            Dim adLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
            'Lock the document
            adLock = Me.acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try
                'Start the transaction
                Dim acTrans As Transaction = Me.acDoc.Database.TransactionManager.StartTransaction()

                'connect to the acad database Blocktable and blockTable record
                acBlkTbl = acTrans.GetObject(Me.acDoc.Database.BlockTableId, OpenMode.ForRead)
                ' Model space is opened for write so the new text can be appended.
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Try
                    Dim acText As DBText
                    acText = New DBText()
                    acText.SetDatabaseDefaults()
                    acText.Position = New Point3d(PositionX, PositionY, 0)
                    acText.Height = TextSize
                    acText.TextString = PropValue
                    acText.Rotation = rot
                    acText.HorizontalMode = TextHorizontalMode.TextCenter
                    'add the text to the block table record and the transaction
                    acBlkTblRec.AppendEntity(acText)
                    ' The new text must be registered with the transaction before commit, or it is
                    ' not persisted.
                    acTrans.AddNewlyCreatedDBObject(acText, True)
                    acTrans.Commit()
                Catch ex As Exception
                    'If there is an error abort the transaction
                    acTrans.Abort()
                Finally
                    acTrans.Dispose()
                End Try
            Finally
                If Not adLock Is Nothing Then
                    adLock.Dispose()
                End If
            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Velocity from flow and connection size, scaled by a unit-dependent constant and rounded to
    ''' two decimals. For example, imperial with flow 100 and size 2 gives 0.408498 * 100 / 4 =
    ''' 10.21245, which becomes 10.21. Metric with the same inputs gives 530.57275, which becomes
    ''' 530.57.
    ''' </summary>
    Private Function CalculateVelocity(Flow As Double, ConnSize As Double, unitType As EnumUnitType) As Double
        If unitType = EnumUnitType.Imperial Then
            Return Math.Round(0.408498 * Flow / (ConnSize * ConnSize), 2)
        End If
        Return Math.Round(21.22291 * Flow / (ConnSize * ConnSize), 2)
    End Function

    Private Sub TxtPressure_TextChanged(sender As Object, e As EventArgs) Handles TxtPressure.TextChanged, TxtMaxFlow.TextChanged
        ' Text turns red only when it is non-empty and non-numeric; blank or whitespace-only text
        ' stays normal. VB's And evaluates both sides.
        If Not IsNumeric(sender.text) And sender.text.trim <> String.Empty Then
            sender.ForeColor = Color.Red
        Else
            sender.ForeColor = SystemColors.WindowText
            ' This handler is attached to the pressure and flow boxes, so of the two senders
            ' tested, the velocity is recomputed on flow edits.
            If sender Is Me.TxtConnSize Or sender Is TxtMaxFlow Then
                Dim Flow As Double = 0
                ' TryParse leaves 0 on failure, so unparsable flow or size clears the velocity box
                ' instead of throwing.
                Double.TryParse(TxtMaxFlow.Text, Flow)
                Dim ConnSize As Double = 0
                Double.TryParse(TxtConnSize.Text, ConnSize)
                If Flow > 0 And ConnSize > 0 Then
                    txtVelocity.Text = CalculateVelocity(Flow, ConnSize, CurntUnitType)
                Else
                    txtVelocity.Text = String.Empty
                End If
            End If
        End If
    End Sub

    Private Sub EditPortConnData_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Call CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    ''' <summary>
    ''' Resolves a display name and an internal name for a port attribute. The second ByRef
    ''' parameter receives the display form and the third receives the internal form. Exceptions are
    ''' swallowed, so the outputs keep whatever the caller passed in.
    ''' </summary>
    Public Sub GetPortNameOfShape(ByVal oTrans As Transaction, _
                                   ByVal oattref As Autodesk.AutoCAD.DatabaseServices.AttributeReference, _
                                   ByRef oPortName As String, _
                                   ByRef oPortInternalName As String)
        'Lock the document
        Dim adLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        adLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            oattref.UpgradeOpen()
            Dim xdata = oattref.GetXDataForApplication("DualPortName")
            Dim SubName As String = String.Empty
            Dim MainPortName As String

            Dim txtno As Double

            ' In DualPortName xdata, the first ASCII string is the main name, later strings are
            ' the sub-name, and the real value selects the format.
            If Not xdata Is Nothing Then
                Dim i As Integer = 0
                For Each item As TypedValue In xdata
                    ' Throw out the AppID from the list
                    If (item.TypeCode = DxfCode.ExtendedDataAsciiString) Then
                        If i = 0 Then
                            MainPortName = item.Value
                        Else
                            SubName = item.Value
                        End If
                        i += 1
                    End If
                    If (item.TypeCode = DxfCode.ExtendedDataReal) Then
                        txtno = item.Value
                    End If
                Next

                ' Format choice: 2 gives "Main(Sub)", for example "In(A)"; 0 gives the upper-cased
                ' main name; 1 gives the upper-cased sub-name. Any other value leaves the display
                ' output untouched. With no real entry, txtno stays 0.
                If txtno = 2 Then
                    oPortName = MainPortName & "(" & SubName & ")"

                ElseIf txtno = 0 Then
                    oPortName = MainPortName.ToUpperInvariant
                ElseIf txtno = 1 Then
                    oPortName = SubName.ToUpperInvariant
                End If
                oPortInternalName = MainPortName
            Else
                ' Without DualPortName xdata, both outputs are simply the attribute text.
                oPortName = oattref.TextString
                oPortInternalName = oattref.TextString
            End If


        Catch ex As System.Exception

        Finally
            If Not adLock Is Nothing Then
                adLock.Dispose()
            End If
        End Try
    End Sub
End Class
