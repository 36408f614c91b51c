' Writes a symbol's cavity and constraint properties as an XML record into its block reference's
' extended data, and builds and saves the manifold properties XML from this control's buttons and
' text fields. When no stored properties can be read, a fixed default XML is used instead.
' Clicking a column 2 cell of DGVCavityInfo toggles a checked face list just below that cell. The
' row and column indices saved by that click are the shared state that lets the list's handler
' write PreferaedFace.Items(0) back into the same cell. Leaving or disposing the control turns
' LWDISPLAY off, and switching documents updates the shared acDoc and calls UnHighLightAllNet.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports HydrawCADDataInterface
Imports HydrawNetList_DBN
Imports System.Xml
Imports System.Drawing

Partial Public Class CavityBrowser
    Inherits UserControl


    Private Class MyCavity
        Private objXD As VESTManifoldObject.Cavity

        ''' <summary>
        ''' Returns the wrapped cavity's CavityName, so any control that shows items through
        ''' ToString shows that name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Cavity.CavityName
        End Function

        Public Property Cavity() As VESTManifoldObject.Cavity
            Get
                Return objXD
            End Get
            Set(ByVal value As VESTManifoldObject.Cavity)
                objXD = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' HydrawCompOrPort is an Object, so each member access is late-bound; a missing member or
    ''' value throws into the Catch before the XData is assigned, although any constraint values
    ''' already blanked stay blanked.
    ''' </summary>
    Private Sub AddQMXdataToSymbol(ByVal acTrans As Transaction, ByVal HydrawCompOrPort As Object)

        Try
            Dim oBlkRef As BlockReference = GetEntityFromHandle(acTrans, CStr(HydrawCompOrPort.Symbol.ShapeID))

            Dim regAppTbl As RegAppTable

            ' The table is opened for write so the application name can be registered first,
            ' because AutoCAD rejects XData whose application name is not in the RegAppTable.
            regAppTbl = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForWrite)
            If Not regAppTbl.Has(QMsymbolDataAppName) Then
                Dim regAppTblRec As New RegAppTableRecord
                regAppTblRec.Name = QMsymbolDataAppName
                regAppTbl.Add(regAppTblRec)
                ' Hands the new record to the transaction, so it is committed or rolled back
                ' together with the XData change.
                acTrans.AddNewlyCreatedDBObject(regAppTblRec, True)
            End If
            ' The root element is named QMsymbolDataAppName and always gets these six children,
            ' followed by up to four optional ones, giving 6 to 10 children.
            Dim QMdataXDoc As New XDocument
            Dim oParentDataElem As New XElement(QMsymbolDataAppName)
            Dim DataElem As XElement
            DataElem = New XElement("QMCavityName", HydrawCompOrPort.ModelData.Item("CavityName").Value)
            oParentDataElem.Add(DataElem)
            DataElem = New XElement("FaceConstraints", HydrawCompOrPort.InternalProperties.Item("FaceConstraints").Value)
            oParentDataElem.Add(DataElem)
            DataElem = New XElement("StampingText", HydrawCompOrPort.InternalProperties.Item("StampingText").Value)
            oParentDataElem.Add(DataElem)
            DataElem = New XElement("TypeOfCompOutline", HydrawCompOrPort.InternalProperties.Item("TypeOfCompOutline").Value)
            oParentDataElem.Add(DataElem)
            DataElem = New XElement("CompOutline", HydrawCompOrPort.InternalProperties.Item("ComponentOutline").Value)
            oParentDataElem.Add(DataElem)
            DataElem = New XElement("FPEnvelopeAngle", HydrawCompOrPort.InternalProperties.Item("FPEnvelopeAngle").Value)
            oParentDataElem.Add(DataElem)

            Dim FPIndex As Integer

            ' CInt throws on a non-numeric value, which skips the rest, so nothing is written to
            ' the block.
            FPIndex = CInt(HydrawCompOrPort.InternalProperties.Item("FaceConstraints").Value)

            ' Any value that is not a single face clears the edge and cavity constraints on the
            ' component itself, not just in the XML. For example, 3 (faces 1 and 2) or 0 blanks
            ' them, while 4 keeps them.
            If Not IsConstrainedToSingleFace(FPIndex) Then
                If HydrawCompOrPort.InternalProperties.PropertyExists("Constraint_W_Edge1") = True Then
                    HydrawCompOrPort.InternalProperties.Item("Constraint_W_Edge1").Value = String.Empty
                End If
                If HydrawCompOrPort.InternalProperties.PropertyExists("Constraint_W_Edge2") = True Then
                    HydrawCompOrPort.InternalProperties.Item("Constraint_W_Edge2").Value = String.Empty
                End If
                If HydrawCompOrPort.InternalProperties.PropertyExists("Constraint_W_Cavity_ID1") = True Then
                    HydrawCompOrPort.InternalProperties.Item("Constraint_W_Cavity_ID1").Value = String.Empty
                End If
            End If

            ' These elements are added only when the property exists, so a blanked constraint is
            ' still written, as an empty element.
            If HydrawCompOrPort.InternalProperties.PropertyExists("Constraint_W_Edge1") = True Then
                DataElem = New XElement("Constraint_W_Edge1", HydrawCompOrPort.InternalProperties.Item("Constraint_W_Edge1").Value)
                oParentDataElem.Add(DataElem)
            End If

            If HydrawCompOrPort.InternalProperties.PropertyExists("Constraint_W_Edge2") = True Then
                DataElem = New XElement("Constraint_W_Edge2", HydrawCompOrPort.InternalProperties.Item("Constraint_W_Edge2").Value)
                oParentDataElem.Add(DataElem)
            End If

            If HydrawCompOrPort.InternalProperties.PropertyExists("Constraint_W_Cavity_ID1") = True Then
                DataElem = New XElement("Constraint_W_Cavity_ID1", HydrawCompOrPort.InternalProperties.Item("Constraint_W_Cavity_ID1").Value)
                oParentDataElem.Add(DataElem)
            End If

            If HydrawCompOrPort.InternalProperties.PropertyExists("UseMaxPortDia") = True Then
                DataElem = New XElement("UseMaxPortDia", HydrawCompOrPort.InternalProperties.Item("UseMaxPortDia").Value)
                oParentDataElem.Add(DataElem)
            End If

            QMdataXDoc.Add(oParentDataElem)

            'Get the data in string format from the xml document
            Dim oResBuff As ResultBuffer = GetBufferFromString(QMdataXDoc.ToString, QMsymbolDataAppName)

            ' The reference is switched to write only for the XData assignment and then back to
            ' read. Assigning XData for this application name replaces its earlier entry on the
            ' block.
            oBlkRef.UpgradeOpen()
            oBlkRef.XData = oResBuff
            oBlkRef.DowngradeOpen()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only for 1, 2, 4, 8, 16 and 32, the single-bit values that match the six
    ''' Face_Index values in the default manifold XML. Combined or zero values such as 3 or 0 return
    ''' False.
    ''' </summary>
    Private Function IsConstrainedToSingleFace(ByVal FPIndex As Integer) As Boolean

        Select Case FPIndex
            Case 1
                Return True
            Case 2
                Return True
            Case 4
                Return True
            Case 8
                Return True
            Case 16
                Return True
            Case 32
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Fallback XML for when no manifold properties are stored. It sets Mounting_Face to 4, marks
    ''' only face 4 as free of valves and ports, and gives the mounting hole 2 holes with cavity BH.
    ''' </summary>
    Private Function GetDefaultManifoldProps() As String
        Dim DefManProp As String = "<Manifold Manifold_Material=""Aluminum"" Mounting_Face=""4"" ManifoldPressure=""0"" Slenderness_Ratio= "
        DefManProp = DefManProp & " ""25"" XDrill_Standard_To_Use=""SAE"" Blank_Sizes_To_Use=""My Custom Size"" Drill_Sizes_To_Use=""My Custom Size"" Design_Unit=""Inches""> "
        DefManProp = DefManProp & "<Title_Block_Info DWG_No=""QM"" Title=""DWGTitle"" Customer=""Customer"" DrawnBy=""QM"" CheckedBy=""QM"" ApprovedBy=""QM"" Projection_Type=""Third Angle""/> <Wall_Thickness Inside_Block=""0.188"" Block_Surface=""0.03""/> "
        DefManProp = DefManProp & "<Mounting_Hole is_Through=""False"" No_Of_Holes=""2"" CavityName=""BH""/> "
        DefManProp = DefManProp & "<Face_Properties> <Face Face_Index=""1"" Is_Free_Of_Valves=""False"" Is_Free_Of_Ports=""False""/> <Face Face_Index=""2"" Is_Free_Of_Valves=""False"" Is_Free_Of_Ports=""False""/> <Face Face_Index=""4"" Is_Free_Of_Valves=""True"" Is_Free_Of_Ports=""True""/> <Face Face_Index=""8"" Is_Free_Of_Valves=""False"" Is_Free_Of_Ports=""False""/> <Face Face_Index=""16"" Is_Free_Of_Valves=""False"" Is_Free_Of_Ports=""False""/> <Face Face_Index=""32"" Is_Free_Of_Valves=""False"" Is_Free_Of_Ports=""False""/> </Face_Properties></Manifold>"
        Return DefManProp
    End Function

    ''' <summary>
    ''' This function saves the manifold properties selected by the user
    ''' </summary>
    Private Sub PopulatePageSheet()
        Dim ManProp As String = ReadManifoldProperties()
        ' A blank or whitespace-only string falls back to the default. Text that is not blank but
        ' fails LoadXml leaves xmlDoc empty, so the edits below are skipped and an empty string is
        ' saved.
        If ManProp.Trim = String.Empty Then
            ManProp = GetDefaultManifoldProps()
        End If
        Dim xmlDoc As New XmlDocument
        Try
            xmlDoc.LoadXml(ManProp)
        Catch ex As Exception

        End Try

        If xmlDoc.ChildNodes.Count > 0 Then
            ' The first child node is treated as the Manifold element, and its attributes are
            ' overwritten in place.
            Dim manifoldnode As XmlNode = xmlDoc.ChildNodes.Item(0)
            If manifoldnode.Attributes.Count > 0 Then
                ' Text is passed through ReplaceSpecialCharatersInXmlString because InnerXml
                ' parses its value as markup rather than plain text.
                manifoldnode.Attributes.GetNamedItem("Manifold_Material").InnerXml = PublicFunctions.ReplaceSpecialCharatersInXmlString(BlankSizeComb.Text)
                manifoldnode.Attributes.GetNamedItem("Blank_Sizes_To_Use").InnerXml = PublicFunctions.ReplaceSpecialCharatersInXmlString(BlankSizeComb.Text)
                ' The pressure is set in its own Try, so a failure here keeps the two attributes
                ' already changed and the code goes on to the mounting hole node.
                Try
                    manifoldnode.Attributes.GetNamedItem("ManifoldPressure").InnerXml = TxtManifoldPressure.Text
                Catch ex As Exception
                    'Do Nothing
                End Try
            End If

            Dim MntHoleNode As XmlNode = manifoldnode.SelectSingleNode("Mounting_Hole")
            Dim mntCavityName As String = ""
            If MntHoleNode.Attributes.Count > 0 Then
                ' is_Through is encoded as 1 for through, 2 for threaded and 0 when neither button
                ' is checked. No_Of_Holes is 0 when None is checked and 2 otherwise.
                If thruRdBtn.Checked = True Then
                    MntHoleNode.Attributes.GetNamedItem("is_Through").InnerXml = "1"
                ElseIf ThrdedRdBtn.Checked = True Then
                    MntHoleNode.Attributes.GetNamedItem("is_Through").InnerXml = "2"
                Else
                    MntHoleNode.Attributes.GetNamedItem("is_Through").InnerXml = "0"
                End If
                If NoneRdioBtn.Checked = True Then
                    MntHoleNode.Attributes.GetNamedItem("No_Of_Holes").InnerXml = CStr(0)
                Else
                    MntHoleNode.Attributes.GetNamedItem("No_Of_Holes").InnerXml = CStr(2)
                End If
                ' A Mounting_Hole that lacks CavityName gets one, so the assignment just below
                ' always finds the attribute.
                If MntHoleNode.Attributes.GetNamedItem("CavityName") Is Nothing Then
                    Dim MyAttribute As XmlAttribute = MntHoleNode.OwnerDocument.CreateAttribute("CavityName")
                    MyAttribute.InnerXml = "BH"
                    MntHoleNode.Attributes.Append(MyAttribute)
                End If
                ' An empty MountingHoleCavityName falls back to BH, the same value the default XML
                ' uses.
                If MountingHoleCavityName = String.Empty Then
                    MntHoleNode.Attributes.GetNamedItem("CavityName").InnerXml = "BH"
                Else
                    MntHoleNode.Attributes.GetNamedItem("CavityName").InnerXml = MountingHoleCavityName
                End If
            End If

        End If

        ' Saves on every call, whether or not any edits were made above.
        SaveManifoldProperies(xmlDoc.InnerXml)

    End Sub

    Private Sub DGVCavityInfo_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DGVCavityInfo.CellMouseClick
        ' Only column 2 reacts, and RowIndex -1 (the header row) is excluded.
        If (e.ColumnIndex = 2) And (Not e.RowIndex = -1) Then
            ' Saved for oFaceListBox_SelectedIndexChanged, which writes to this cell later.
            oselectedRowIndex = e.RowIndex
            oSelectedColumnIndex = e.ColumnIndex

            Dim iHeight As Integer = DGVCavityInfo.Rows(e.RowIndex).Height
            Dim cellBounds As Rectangle = DGVCavityInfo.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
            ' The cell rectangle is relative to the grid, so the grid's Left and Top plus one row
            ' height are added. For example, a cell at (100,40) in a grid at (10,20) with 22-pixel
            ' rows places the list at (110,82), just below the cell.
            cellBounds.X = cellBounds.X + DGVCavityInfo.Left
            cellBounds.Y = cellBounds.Y + (DGVCavityInfo.Top + iHeight)
            oFaceListBox.Location = New Point(cellBounds.X, cellBounds.Y)
            oFaceListBox.BringToFront()

            ' The Tag records, per cell, whether the list is open. A cell whose Tag is unset or
            ' "FALSE" opens the list, and a second click on the same cell closes it.
            If (DGVCavityInfo.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag = "TRUE") Then
                oFaceListBox.Visible = False
                DGVCavityInfo.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag = "FALSE"
            Else
                oFaceListBox.Visible = True
                DGVCavityInfo.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag = "TRUE"
                oFaceListBox.MultiColumn = True
                UpdateFaceSelectText()
                ' Writes the text after UpdateFaceSelectText has run, so the cell shows the
                ' current selection as soon as the list opens.
                DGVCavityInfo.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = PreferaedFace.Items(0)
            End If

        Else

        End If
    End Sub

    Private Sub oFaceListBox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles oFaceListBox.ItemCheck
        ' Index 0 is "Any". Checking it clears every other item, and checking any other item
        ' clears "Any". Unchecking changes nothing else, so the nested ItemCheck events raised by
        ' SetItemChecked(False) do nothing further.
        If e.Index = 0 Then 'Any Selected
            If e.NewValue = CheckState.Checked Then
                For X As Integer = 1 To oFaceListBox.Items.Count - 1
                    oFaceListBox.SetItemChecked(X, False)
                Next
            End If
        Else
            If e.NewValue = CheckState.Checked Then
                'use to remove "Any" when something else is selected 
                oFaceListBox.SetItemChecked(0, False)
            End If
        End If
    End Sub

    Private Sub oFaceListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oFaceListBox.SelectedIndexChanged
        UpdateFaceSelectText()
        DGVCavityInfo.Rows(oselectedRowIndex).Cells(oSelectedColumnIndex).Value = PreferaedFace.Items(0)

    End Sub


    Private Sub CavityBrowser_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Try
            ' Runs only when LWDISPLAY is 1; otherwise UnHighLightAllNet is not called either.
            If (Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LWDISPLAY") = 1) Then
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LWDISPLAY", 0)
                UnHighLightAllNet()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub DGVCavityInfo_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DGVCavityInfo.ColumnWidthChanged
        ' Keeps the drop-down list as wide as the PreferaedFace column whenever any column is
        ' resized.
        oFaceListBox.Width = PreferaedFace.Width
    End Sub

    Private Sub CavityBrowser_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' Unlike the Leave handler, this only resets LWDISPLAY and does not call
            ' UnHighLightAllNet.
            If (Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LWDISPLAY") = 1) Then
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LWDISPLAY", 0)
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub Docmanager_DocumentActivationChanged(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentActivationChangedEventArgs) Handles docmanager.DocumentActivationChanged
        ' acDoc must follow the active document because AddQMXdataToSymbol uses acDoc.Database to
        ' reach the RegAppTable.
        acDoc = docmanager.CurrentDocument
        UnHighLightAllNet()
    End Sub

End Class
