' Builds a read-only report of a manifold's cavities, external ports and nets, shown both in grid
' user controls and as tab-aligned text in the TextReport rich text box. The constructor stores
' the manifold, net list and emboss texts. Load then runs CreateReport, which writes a header into
' the off-screen DummyRTBox and calls ComponentReportInGrid to fill the grids and the text.
' CreateReport then appends that text to the header and bolds recorded line numbers in both boxes.
' View and Save write DummyRTBox to a .wri file. NetMismatchList and ExtraCavitiesList compare
' schematic and design cavity collections keyed by component ID, appending sections in the same
' bold-marked format.
Imports System.Data.OleDb
Imports VESTManifoldObject
Imports SelsaRen
Imports RenneRo
Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDrawCAD_ManifoldInterface
Imports System.Drawing.Color


Public Class frmCheckDesign4Schematic
    Inherits System.Windows.Forms.Form

    Private isInitialised As Boolean = False
    Dim strUnit As String

    ''' <summary>
    ''' Shared instance slot; both FormClosed handlers dispose it and reset it to Nothing.
    ''' </summary>
    Private Shared myInstance As frmCheckDesign4Schematic
    Private FAccessCode As String

    ''' <summary>
    ''' Off-screen copy of the report. CreateReport fills it with the header plus TextReport's text
    ''' and bold lines, and btnView and btnSave save it as rich text. Each rebuild disposes the
    ''' previous box before creating a new one.
    ''' </summary>
    Friend DummyRTBox As RichTextBox

    ''' <summary>
    ''' Schematic side of the comparison, keyed by component ID and holding mCavityFP entries, as
    ''' NetMismatchList reads them.
    ''' </summary>
    Private SchematicCavityColl As Collection
    ''' <summary>
    ''' Design side of the comparison, keyed by component ID; ExtraCavitiesList reads IsXPort and
    ''' CavityName from its entries by key.
    ''' </summary>
    Private DesignCavityColl As Collection

    Private objManifoldHI As Manifold
    ''' <summary>
    ''' Iteration order for ExtraCavitiesList; DesignCavityColl supplies the entry for each ID.
    ''' </summary>
    Private DesignCavityCompIDList As List(Of String)
    ''' <summary>
    ''' Iteration order for NetMismatchList; an ID is compared only when both collections contain
    ''' it.
    ''' </summary>
    Private SchematicCavityCompIDList As List(Of String)
    Private SchematicMHColl As Collection
    Private DesignMHColl As Collection

    Private CheckConstructionPortinSchematic As Boolean
    Private CheckFlowinSchematic As Boolean
    Private CheckPreferredfaceInSchematic As Boolean
    Private CheckPortTypeInSchematic As Boolean

    ''' <summary>
    ''' Rule line written between headings and rows in every text section and around the report
    ''' header.
    ''' </summary>
    Public LongLineString As String = "------------------------------------------------------------------------------------------------------------------------------------------------------"
    Private DIALOGBOXCAPTION As String
    ''' <summary>
    ''' Net list whose rows fill the net grid and text; it comes from the constructor, separately
    ''' from the manifold.
    ''' </summary>
    Private Netlist As SelsaRen.NetLists
    ''' <summary>
    ''' Emboss text items searched by GetStampingText, indexed from 1 and matched on
    ''' AttachedCavityID.
    ''' </summary>
    Private EmbossTextCollHI As Collection
    ''' <summary>
    ''' Shared localized string source, set through SetResourceManager before any instance is
    ''' constructed.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager

    ''' <summary>
    ''' Zero-based TextReport line numbers to bold; CreateReport offsets them by the header's line
    ''' count for DummyRTBox.
    ''' </summary>
    Private collBoldLineNo As Collection
    Private CheckMH As Boolean = False
    ''' <summary>
    ''' Gates the bolding pass in CreateReport. The check routines set it True when they write a
    ''' row, and CreateReport sets it True before building.
    ''' </summary>
    Private IssuesFound As Boolean = False


    ''' <summary>
    ''' One component's entry in the schematic or design collection: the main cavity plus, for a
    ''' footprint, its child cavities. All cavities are held as Object and used late-bound.
    ''' </summary>
    Private Class mCavityFP

        Public ComponentID As String
        Public CavityName As String
        Public CavityID As String
        Public ParentCavity As Object
        Public ChildCavities As Collection
        Public IsFootprint As Boolean
        Public IsXPort As Boolean

        ''' <summary>
        ''' Case-insensitive search by port application name. ParentCavity is checked first, then
        ''' each child in collection order, and the first match or Nothing is returned. ParentCavity
        ''' must be set, or the first comparison throws; ChildCavities may be Nothing.
        ''' </summary>
        Public Function GetCavityByPAN(ByVal StrPAN As String) As Object
            If ParentCavity.PortApplicationName.ToString.ToUpper = StrPAN.ToUpper Then
                Return ParentCavity
            End If
            If Not ChildCavities Is Nothing Then
                Dim objCav
                For Each objCav In ChildCavities
                    If objCav.PortApplicationName.ToString.ToUpper = StrPAN.ToUpper Then
                        Return objCav
                    End If
                Next
            End If
            Return Nothing
        End Function

    End Class


    ''' <summary>
    ''' Returns the report header: a localized title, a rule, the active AutoCAD drawing's name,
    ''' today's date with the current time, and a Revision label with no value. A closing rule and a
    ''' blank line follow. It needs an active document for doc.Name.
    ''' </summary>
    Public Function SchematicCheckReportHeader() As String

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim Ret As String = String.Empty
        Ret += resManager.GetString("ExportToMdtoolsReport") & vbNewLine
        Ret += vbNewLine
        Ret += LongLineString & vbNewLine
        Ret += resManager.GetString("DrawingName") & ": " & doc.Name & vbNewLine
        Ret += resManager.GetString("DateTime") & ": " & Today & " " & TimeOfDay & vbNewLine
        Ret += resManager.GetString("Revision") & ": " & vbNewLine
        ' The trailing blank line is where CreateReport's appended section text begins.
        Ret += LongLineString & vbNewLine + vbNewLine
        Return Ret

    End Function


    ''' <summary>
    ''' Rebuilds the whole report. It fills TextReport through ComponentReportInGrid and prefixes
    ''' the header to a copy in DummyRTBox. It then bolds the title and every recorded section line
    ''' in both boxes, shifting the indices for the header.
    ''' </summary>
    Private Sub CreateReport()

        Dim Ix As Integer

        ' Disposing the previous box keeps repeated runs from leaving an undisposed control
        ' behind.
        If Not DummyRTBox Is Nothing Then
            DummyRTBox.Dispose()
            DummyRTBox = Nothing
        End If

        DummyRTBox = New RichTextBox
        ' With word wrap off, each logical line stays one line, so the numbers in collBoldLineNo
        ' address the same text in both boxes.
        DummyRTBox.WordWrap = False

        TextReport.Text = String.Empty
        ' The font is reset to regular so bold from a previous run does not carry into the new
        ' text.
        TextReport.Font = New System.Drawing.Font(TextReport.Font, Drawing.FontStyle.Regular)
        ' The off-screen box copies TextReport's font and size so both lay text out alike.
        DummyRTBox.Font = TextReport.Font
        DummyRTBox.BulletIndent = TextReport.BulletIndent
        DummyRTBox.Width = TextReport.Width
        DummyRTBox.Height = TextReport.Height
        DummyRTBox.BorderStyle = TextReport.BorderStyle

        collBoldLineNo = New Collection

        DummyRTBox.Text = SchematicCheckReportHeader()

        LabelStatus1.Text = "Creating Report..."
        LabelStatus1.Visible = True
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        ' Set before the build so the bolding loop below runs even when no check reported an
        ' issue.
        IssuesFound = True

        ' Fills the grids, appends the section text to the cleared TextReport, and records the
        ' lines to bold.
        ComponentReportInGrid(ComponentUC, TextReport, collBoldLineNo)

        Dim HeaderLines As Integer = DummyRTBox.GetLineFromCharIndex(DummyRTBox.TextLength)
        DummyRTBox.Text = DummyRTBox.Text + TextReport.Text

        BoldLine(DummyRTBox, 0)

        If IssuesFound Then
            For Each Ix In collBoldLineNo
                BoldLine(TextReport, Ix)
                BoldLine(DummyRTBox, HeaderLines + Ix)
            Next

        End If

        ProgressBar1.Value = 100
        LabelStatus1.Text = "Completed"
        TextReport.SelectionStart = 0

        Exit Sub
    End Sub

    ''' <summary>
    ''' Selects the full text of one zero-based line, applies a bold copy of the box's font, and
    ''' clears the selection. A line number outside the box's Lines array throws inside the Try, and
    ''' the call returns without change.
    ''' </summary>
    Public Sub BoldLine(ByVal oTextBox As RichTextBox, ByVal lineNo As Integer)

        Try
            Dim lineStart As Integer

            oTextBox.DeselectAll()
            lineStart = oTextBox.GetFirstCharIndexFromLine(lineNo)

            oTextBox.Select(lineStart, oTextBox.Lines(lineNo).Length)
            oTextBox.SelectionFont = New System.Drawing.Font(oTextBox.Font, Drawing.FontStyle.Bold)
            oTextBox.DeselectAll()
        Catch ex As Exception
            Exit Sub
        End Try
        Exit Sub

    End Sub


    ''' <summary>
    ''' Resets the schematic and design collections and ID lists, replaces objManifoldHI with a new
    ''' Manifold, and restarts DummyRTBox with a Conformance to Schematic title line. It does not
    ''' fill the collections itself.
    ''' </summary>
    Public Sub CreateSchematicReport(ByRef oBoldLineColl As Collection, ByVal Manifoldxml As String)

        SchematicCavityColl = New Collection
        DesignCavityColl = New Collection
        DesignCavityCompIDList = New List(Of String)
        SchematicCavityCompIDList = New List(Of String)
        SchematicMHColl = New Collection
        DesignMHColl = New Collection


        objManifoldHI = New Manifold

        If Not DummyRTBox Is Nothing Then
            DummyRTBox.Dispose()
            DummyRTBox = Nothing
        End If

        DummyRTBox = New RichTextBox
        DummyRTBox.WordWrap = False

        DummyRTBox.Text = String.Concat(vbNewLine, _
            "Conformance to Schematic ", vbNewLine)

    End Sub


    ''' <summary>
    ''' Joins the file names of the cavity's linked CAD files with commas, so files a.dwg and b.step
    ''' give "a.dwg,b.step". No files, or a Nothing list, gives an empty string.
    ''' </summary>
    Private Function ReadCADFiles(ByVal oCavity As Cavity) As String

        Dim CadFileInfo As String = "", FileDesc As Cavity.Documents
        If Not oCavity.ComponentProperties.LinkedCADFiles Is Nothing Then
            With oCavity.ComponentProperties
                For Each objDocument As Cavity.Documents In .LinkedCADFiles

                    FileDesc = objDocument

                    If CadFileInfo = "" Then
                        CadFileInfo = FileDesc.FileName
                    Else
                        CadFileInfo &= "," & FileDesc.FileName
                    End If

                Next
            End With
        End If
        Return CadFileInfo

    End Function


    ''' <summary>
    ''' Fills the component, external port and net grids and builds matching tab-aligned text
    ''' sections in one string. It walks the manifold's cavities twice: once for component and
    ''' external-port grid rows plus component text, and once for external-port text. Net rows come
    ''' from Netlist. The text and two bold positions are added to oTextBox only at the end.
    ''' </summary>
    Private Sub ComponentReportInGrid(ByRef MissingCompAndPort As ShowComponentReportUserControl, ByRef oTextBox As RichTextBox, ByRef BoldLineColl As Collection)

        Dim strBuildNo As String = String.Empty
        strBuildNo &= resManager.GetString("ComponentsAndOrifices") & vbNewLine
        strBuildNo &= LongLineString & vbNewLine

        ' Grids are cleared and hidden first; the first cavity shows them again when it writes the
        ' headings.
        ComponentUC.ShowReportDatagrid.Rows.Clear()

        ComponentUC.Visible = True
        ComponentUC.ShowReportDatagrid.Visible = False
        ComponentUC.lblTitle.Text = resManager.GetString("ComponentsAndOrifices")
        ComponentUC.PnlTitlename.BackColor = System.Drawing.SystemColors.Control

        ExternalPortUC.ShowReportDatagrid.Rows.Clear()
        ExternalPortUC.Visible = True
        ExternalPortUC.ShowReportDatagrid.Visible = False
        ExternalPortUC.lblTitle.Text = " " & resManager.GetString("ExternalPorts")
        ExternalPortUC.PnlTitlename.BackColor = System.Drawing.SystemColors.Control

        Dim Heading As Boolean = True

        ' Headings for both grids and the text table are written once, on the first cavity, so a
        ' manifold without cavities leaves both grids hidden.
        If objManifoldHI.NumberOfCavities > 0 Then
            For iCav As Integer = 1 To objManifoldHI.NumberOfCavities

                Dim objMainCav As Cavity = objManifoldHI.GetCavity(iCav)

                If Heading Then

                    ComponentUC.ShowReportDatagrid.Visible = True
                    ComponentUC.lblnoissuesfound.Visible = False

                    ComponentUC.ShowReportDatagrid.Columns(0).HeaderText = resManager.GetString("ItemID")
                    ComponentUC.ShowReportDatagrid.Columns(1).HeaderText = resManager.GetString("CavityNameHeading")
                    ComponentUC.ShowReportDatagrid.Columns(2).HeaderText = resManager.GetString("PortName")
                    ComponentUC.ShowReportDatagrid.Columns(3).HeaderText = resManager.GetString("Flow")
                    ComponentUC.ShowReportDatagrid.Columns(4).HeaderText = resManager.GetString("Type")
                    ComponentUC.ShowReportDatagrid.Columns(5).HeaderText = resManager.GetString("NetName")
                    ComponentUC.ShowReportDatagrid.Columns(6).HeaderText = resManager.GetString("Engraving")
                    ComponentUC.ShowReportDatagrid.Columns(7).HeaderText = resManager.GetString("CADFiles")
                    ComponentUC.ShowReportDatagrid.Columns(8).HeaderText = resManager.GetString("FacePreferance")


                    ExternalPortUC.ShowReportDatagrid.Visible = True
                    ExternalPortUC.lblnoissuesfound.Visible = False

                    ExternalPortUC.ShowReportDatagrid.Columns(0).HeaderText = resManager.GetString("PortName")
                    ExternalPortUC.ShowReportDatagrid.Columns(1).HeaderText = resManager.GetString("CavityNameHeading")
                    ExternalPortUC.ShowReportDatagrid.Columns(2).HeaderText = resManager.GetString("Type")
                    ExternalPortUC.ShowReportDatagrid.Columns(3).HeaderText = resManager.GetString("Flow")
                    ExternalPortUC.ShowReportDatagrid.Columns(4).HeaderText = resManager.GetString("NetName")
                    ExternalPortUC.ShowReportDatagrid.Columns(5).HeaderText = resManager.GetString("Engraving")
                    ExternalPortUC.ShowReportDatagrid.Columns(6).HeaderText = resManager.GetString("CADFiles")
                    ExternalPortUC.ShowReportDatagrid.Columns(7).HeaderText = resManager.GetString("FacePreferance")

                    strBuildNo &= resManager.GetString("ItemID")
                    strBuildNo &= " " & resManager.GetString("CavityNameHeading")
                    strBuildNo &= "    " & resManager.GetString("PortName")
                    strBuildNo &= "  " & resManager.GetString("Flow")
                    strBuildNo &= AddColumnSeparator(resManager.GetString("Type"))
                    strBuildNo &= AddColumnSeparator(resManager.GetString("NetName"))
                    strBuildNo &= AddColumnSeparator(resManager.GetString("Engraving"))
                    strBuildNo &= AddColumnSeparator(resManager.GetString("CADFiles"))
                    strBuildNo &= AddColumnSeparator(resManager.GetString("FacePreferance"))

                    strBuildNo &= vbNewLine & LongLineString & vbNewLine
                    Heading = False

                End If

                ' Per-cavity values shared by every row this cavity produces; the stamping text
                ' and CAD files of the footprint cavity also serve its children.
                Dim ReadCadFilemsg As String = ReadCADFiles(objMainCav)
                Dim stampingText As String = GetStampingText(objMainCav)
                Dim Facepreferance As String = GetNewFaceName(objMainCav.FacePreference)


                ' Only the footprint's own cavity, whose CavityID equals its FootPrintID, produces
                ' rows. It scans all cavities for those whose FootPrintID points at it, which
                ' includes itself. Other footprint members produce nothing when the outer loop
                ' reaches them.
                If objMainCav.IsFootPrint Then
                    If objMainCav.CavityID = objMainCav.FootPrintID Then

                        For ichildcav As Integer = 1 To objManifoldHI.NumberOfCavities

                            Dim objchildcav As Cavity = objManifoldHI.GetCavity(ichildcav)

                            If objchildcav.FootPrintID = objMainCav.CavityID Then
                                ' A child whose component ID contains "&" and whose PAN is CV gets
                                ' two rows, CV-1 and CV-2, from ports 1 and 2. Any other child
                                ' gets one row from port 1, labelled with its PAN.
                                If objchildcav.ComponentID.Contains("&") And objchildcav.PortApplicationName.ToUpper() = "CV" Then
                                    For ij As Integer = 1 To 2

                                        ' The grid row takes the child's component ID and cavity
                                        ' name, while the text row takes the footprint cavity's.
                                        ComponentUC.PopulateGrid(objchildcav.ComponentID, objchildcav.CavityName, "CV-" & ij, _
                                                                objchildcav.GetPortFlow(ij), objchildcav.GetPortConnectionType(ij), _
                                                                objchildcav.GetPortNetName(ij), stampingText, ReadCadFilemsg, Facepreferance)

                                        strBuildNo &= AddColumnSeparator(objMainCav.ComponentID)
                                        strBuildNo &= AddColumnSeparator(objMainCav.CavityName)
                                        strBuildNo &= AddColumnSeparator("CV-" & ij)
                                        strBuildNo &= AddColumnSeparator(objchildcav.GetPortFlow(ij))
                                        strBuildNo &= AddColumnSeparator(objchildcav.GetPortConnectionType(ij))
                                        strBuildNo &= AddColumnSeparator(objchildcav.GetPortNetName(ij))
                                        strBuildNo &= AddColumnSeparator(stampingText)
                                        strBuildNo &= AddColumnSeparator(ReadCadFilemsg)
                                        strBuildNo &= vbTab
                                        strBuildNo &= AddColumnSeparator(Facepreferance)
                                        strBuildNo &= vbNewLine
                                        ' Cleared after the first row, so across all children of
                                        ' one footprint only the first row carries the face
                                        ' preference.
                                        Facepreferance = ""

                                    Next
                                Else
                                    ComponentUC.PopulateGrid(objchildcav.ComponentID, objchildcav.CavityName, objchildcav.PortApplicationName, _
                                    objchildcav.GetPortFlow(1), objchildcav.GetPortConnectionType(1), objchildcav.GetPortNetName(1), stampingText, ReadCadFilemsg, Facepreferance)

                                    strBuildNo &= AddColumnSeparator(objMainCav.ComponentID)
                                    strBuildNo &= AddColumnSeparator(objMainCav.CavityName)
                                    strBuildNo &= AddColumnSeparator(objchildcav.PortApplicationName)
                                    strBuildNo &= AddColumnSeparator(objchildcav.GetPortFlow(1))
                                    strBuildNo &= AddColumnSeparator(objchildcav.GetPortConnectionType(1))
                                    strBuildNo &= AddColumnSeparator(objchildcav.GetPortNetName(1))
                                    strBuildNo &= AddColumnSeparator(stampingText)
                                    strBuildNo &= AddColumnSeparator(ReadCadFilemsg)
                                    strBuildNo &= vbTab
                                    strBuildNo &= AddColumnSeparator(Facepreferance)
                                    strBuildNo &= vbNewLine

                                    Facepreferance = ""
                                End If

                            End If

                        Next

                    End If

                ElseIf objMainCav.CavityType.ToLowerInvariant = "Port".ToLowerInvariant Or _
                    objMainCav.CavityType.ToLowerInvariant = "DH".ToLowerInvariant And _
                    Not objMainCav.IsFootPrint Then

                    ' VB's And binds tighter than Or, so the condition reads Port Or (DH And Not
                    ' IsFootPrint). IsFootPrint is already False in this ElseIf, so every
                    ' non-footprint Port or DH lands here. These fill only the external port grid;
                    ' their text rows come from the second pass.
                    ExternalPortUC.PopulateGrid(objMainCav.ComponentID, objMainCav.CavityName, _
                                                objMainCav.GetPortConnectionType(1), objMainCav.GetPortFlow(1), objMainCav.GetPortNetName(1), _
                                                stampingText, ReadCadFilemsg, Facepreferance)

                    ' Clearing CurrentCell leaves no row shown as selected.
                    ExternalPortUC.ShowReportDatagrid.CurrentCell = Nothing

                    ExternalPortUC.IssuesFound = True


                ElseIf objMainCav.CavityType.ToUpper() = "CV" And objMainCav.ComponentID.Contains("&") Then
                    ' A CV whose component ID contains "&" always gets exactly two rows, from
                    ' ports 1 and 2, both labelled with its PAN.
                    For ijk As Integer = 1 To 2

                        ComponentUC.PopulateGrid(objMainCav.ComponentID, objMainCav.CavityName, objMainCav.PortApplicationName, _
                                                 objMainCav.GetPortFlow(ijk), objMainCav.GetPortConnectionType(ijk), _
                                                 objMainCav.GetPortNetName(ijk), stampingText, ReadCadFilemsg, Facepreferance)

                        strBuildNo &= AddColumnSeparator(objMainCav.ComponentID)
                        strBuildNo &= AddColumnSeparator(objMainCav.CavityName)
                        strBuildNo &= AddColumnSeparator(objMainCav.PortApplicationName)
                        strBuildNo &= AddColumnSeparator(objMainCav.GetPortFlow(ijk))
                        strBuildNo &= AddColumnSeparator(objMainCav.GetPortConnectionType(ijk))
                        strBuildNo &= AddColumnSeparator(objMainCav.GetPortNetName(ijk))
                        strBuildNo &= vbTab
                        strBuildNo &= AddColumnSeparator(stampingText)
                        strBuildNo &= AddColumnSeparator(ReadCadFilemsg)
                        strBuildNo &= vbTab
                        strBuildNo &= AddColumnSeparator(Facepreferance)
                        strBuildNo &= vbNewLine
                        Facepreferance = ""

                    Next


                ElseIf objMainCav.CavityType.ToUpper() = "CV" Then

                    ' Any other CV gets one row per port, labelled Port-1 to Port-n; zero ports
                    ' give no rows. Non-footprint cavities of any type other than Port, DH or CV
                    ' produce no rows at all.
                    For ip As Integer = 1 To objMainCav.NumberOfPorts

                        ComponentUC.PopulateGrid(objMainCav.ComponentID, objMainCav.CavityName, "Port-" & ip, objMainCav.GetPortFlow(ip), _
                                                    objMainCav.GetPortConnectionType(ip), objMainCav.GetPortNetName(ip), _
                                                    stampingText, ReadCadFilemsg, Facepreferance)

                        strBuildNo &= AddColumnSeparator(objMainCav.ComponentID)
                        strBuildNo &= AddColumnSeparator(objMainCav.CavityName)
                        strBuildNo &= AddColumnSeparator("Port-" & ip)
                        strBuildNo &= AddColumnSeparator(objMainCav.GetPortFlow(ip))
                        strBuildNo &= AddColumnSeparator(objMainCav.GetPortConnectionType(ip))
                        strBuildNo &= AddColumnSeparator(objMainCav.GetPortNetName(ip))
                        strBuildNo &= vbTab
                        strBuildNo &= AddColumnSeparator(stampingText)
                        strBuildNo &= AddColumnSeparator(ReadCadFilemsg)
                        strBuildNo &= vbTab
                        strBuildNo &= AddColumnSeparator(Facepreferance)
                        strBuildNo &= vbNewLine

                        Facepreferance = ""
                    Next

                End If
            Next

        End If

        Dim RowHeight As Integer = ComponentUC.ShowReportDatagrid.Rows(0).Height
        Dim ColHeaderHeight As Integer = ComponentUC.ShowReportDatagrid.ColumnHeadersHeight
        Dim totalRow As Integer = ComponentUC.ShowReportDatagrid.RowCount
        ComponentUC.Height = (RowHeight * (totalRow + 1)) + (ColHeaderHeight + 10)

        ' The final height is the grid's top offset plus its preferred height, less 16 pixels.
        ComponentUC.Height = ComponentUC.ShowReportDatagrid.Top + ComponentUC.ShowReportDatagrid.PreferredSize.Height - 16

        strBuildNo &= vbNewLine
        strBuildNo &= resManager.GetString("ExternalPorts") & vbNewLine
        strBuildNo &= LongLineString & vbNewLine


        ' The second pass writes the external port text table, with a heading written only when at
        ' least one cavity qualifies.
        Heading = True

        If objManifoldHI.NumberOfCavities > 0 Then
            For iCav As Integer = 1 To objManifoldHI.NumberOfCavities

                Dim objCavity As Cavity = objManifoldHI.GetCavity(iCav)


                ' With the same precedence, a footprint cavity of type Port passes here, while a
                ' footprint DH is skipped.
                If objCavity.CavityType.ToLowerInvariant = "Port".ToLowerInvariant Or _
                    objCavity.CavityType.ToLowerInvariant = "DH".ToLowerInvariant And _
                    Not objCavity.IsFootPrint Then

                    If Heading Then
                        strBuildNo &= resManager.GetString("PortName")
                        strBuildNo &= resManager.GetString("CavityNameHeading")
                        strBuildNo &= vbTab & AddExtPortColumnSeparator(resManager.GetString("Type"))
                        strBuildNo &= AddExtPortColumnSeparator(resManager.GetString("Flow"))
                        strBuildNo &= AddExtPortColumnSeparator(resManager.GetString("NetName"))
                        strBuildNo &= AddExtPortColumnSeparator(resManager.GetString("Engraving"))
                        strBuildNo &= AddExtPortColumnSeparator(resManager.GetString("CADFiles"))
                        strBuildNo &= AddExtPortColumnSeparator(resManager.GetString("FacePreferance"))

                        strBuildNo &= vbNewLine & LongLineString & vbNewLine
                        Heading = False
                    End If
                    Dim ReadCadFilemsg As String = ReadCADFiles(objCavity)

                    Dim Facepreferance As String = GetNewFaceName(objCavity.FacePreference)
                    Dim StampingText As String = GetStampingText(objCavity)

                    ' Columns follow the external grid's order: name, cavity, type, flow, net,
                    ' engraving, CAD files, face.
                    strBuildNo &= AddExtPortColumnSeparator(objCavity.ComponentID)
                    strBuildNo &= AddExtPortColumnSeparator(objCavity.CavityName)
                    strBuildNo &= vbTab

                    strBuildNo &= AddExtPortColumnSeparator(objCavity.GetPortConnectionType(1))
                    strBuildNo &= AddExtPortColumnSeparator(objCavity.GetPortFlow(1))
                    strBuildNo &= AddExtPortColumnSeparator(objCavity.GetPortNetName(1))
                    strBuildNo &= AddExtPortColumnSeparator(StampingText)
                    strBuildNo &= AddExtPortColumnSeparator(ReadCadFilemsg)
                    strBuildNo &= vbTab
                    strBuildNo &= Facepreferance
                    strBuildNo &= vbNewLine


                End If
            Next

        End If

        ' The external port panel hides when no grid row was added.
        If ExternalPortUC.GridCount = 0 Then
            ExternalPortUC.Visible = False
        Else
            RowHeight = ExternalPortUC.ShowReportDatagrid.Rows(0).Height
            ColHeaderHeight = ExternalPortUC.ShowReportDatagrid.ColumnHeadersHeight
            totalRow = ExternalPortUC.ShowReportDatagrid.RowCount
            ExternalPortUC.Height = (RowHeight * (totalRow + 1)) + (ColHeaderHeight + 10)

            ExternalPortUC.Height = ExternalPortUC.ShowReportDatagrid.Top + ExternalPortUC.ShowReportDatagrid.PreferredSize.Height - 16

        End If

        ' The net section appears only when the manifold reports at least one net, but its rows
        ' come from the Netlist given to the constructor.
        If objManifoldHI.NumberOfNets > 0 Then

            NetListUC.ShowReportDatagrid.Rows.Clear()

            NetListUC.Visible = True
            NetListUC.ShowReportDatagrid.Visible = False
            NetListUC.lblTitle.Text = " " & resManager.GetString("NetList")
            NetListUC.PnlTitlename.BackColor = System.Drawing.SystemColors.Control

            NetListUC.ShowReportDatagrid.Visible = True
            NetListUC.lblnoissuesfound.Visible = False
            NetListUC.ShowReportDatagrid.Columns(0).HeaderText = resManager.GetString("NetName")
            NetListUC.ShowReportDatagrid.Columns(1).HeaderText = resManager.GetString("NetList")
            NetListUC.ShowReportDatagrid.Columns(2).HeaderText = resManager.GetString("NetPressure")

            strBuildNo &= LongLineString & vbNewLine
            strBuildNo &= resManager.GetString("NetInformation") & vbNewLine
            strBuildNo &= LongLineString & vbNewLine
            strBuildNo &= resManager.GetString("NetName")
            strBuildNo &= vbTab
            strBuildNo &= resManager.GetString("NetList")
            strBuildNo &= vbTab & vbTab & vbTab
            strBuildNo &= resManager.GetString("NetPressure")
            strBuildNo &= vbNewLine & LongLineString & vbNewLine


            Dim objNet As SelsaRen.NetList

            For Each objNet In Netlist


                NetListUC.PopulateGrid(objNet.NetName, objNet.NetListString, objNet.NetPressure)
                NetListUC.ShowReportDatagrid.CurrentCell = Nothing

                ' A Nothing pressure prints as 0 in the text, while the grid receives the raw
                ' value.
                Dim DispPressure As String = "0"
                If Not objNet.NetPressure Is Nothing Then
                    DispPressure = objNet.NetPressure
                End If

                strBuildNo &= AddNetListColumnSeparator(objNet.NetName)
                strBuildNo &= AddNetListColumnSeparator(objNet.NetListString)
                strBuildNo &= vbTab
                strBuildNo &= AddNetListColumnSeparator(DispPressure)
                strBuildNo &= vbNewLine

            Next
            NetListUC.IssuesFound = True
            ' The net panel hides when the loop added no grid rows.
            If NetListUC.GridCount = 0 Then
                NetListUC.Visible = False
            End If

            RowHeight = NetListUC.ShowReportDatagrid.Rows(0).Height
            ColHeaderHeight = NetListUC.ShowReportDatagrid.ColumnHeadersHeight
            totalRow = NetListUC.ShowReportDatagrid.RowCount
            NetListUC.Height = (RowHeight * (totalRow + 1)) + (ColHeaderHeight + 10)

            NetListUC.Height = NetListUC.ShowReportDatagrid.Top + NetListUC.ShowReportDatagrid.PreferredSize.Height - 16

        End If

            BoldLineColl.Add(oTextBox.Lines.Length)
            ' A line break separates this section from any text already in the box.
            If oTextBox.Text.Trim() <> String.Empty Then
                oTextBox.Text &= vbNewLine
            End If

            Try
                BoldLineColl.Add(oTextBox.Lines.Length)
            Catch ex As Exception

            End Try

            ' Everything built above, including the component and external port rows, reaches
            ' oTextBox only here.
            oTextBox.Text &= strBuildNo

    End Sub


    ''' <summary>
    ''' Returns the text of the first emboss item whose AttachedCavityID equals the cavity's own ID
    ''' or its footprint ID, so a footprint member also matches text attached to its footprint.
    ''' Returns an empty string when nothing matches.
    ''' </summary>
    Private Function GetStampingText(ByVal oCav As Cavity) As String

        For ix As Integer = 1 To EmbossTextCollHI.Count

            If EmbossTextCollHI(ix).AttachedCavityID = oCav.CavityID Or _
                EmbossTextCollHI(ix).AttachedCavityID = oCav.FootPrintID Then

                Return EmbossTextCollHI(ix).Text

            End If

        Next

        Return String.Empty

    End Function


    ''' <summary>
    ''' Appends an Extra Components and Ports section listing each design component ID absent from
    ''' the schematic collection, with its cavity name. Entries flagged IsXPort are listed only when
    ''' IncludeXPorts is True. With nothing listed, the section ends with No Issues Found and a
    ''' rule.
    ''' </summary>
    Private Sub ExtraCavitiesList(ByRef oTextBox As RichTextBox, ByRef BoldLineColl As Collection, ByVal IncludeXPorts As Boolean)

        Dim CheckPass As Boolean = False
        Dim ErrorMsg As String = String.Empty
        ErrorMsg += "Extra Components and Ports" & vbNewLine
        ErrorMsg += LongLineString & vbNewLine

        Dim Heading As Boolean = True

        For Each ComponentID As String In DesignCavityCompIDList

            If Not SchematicCavityColl.Contains(ComponentID) Then

                If DesignCavityColl(ComponentID).IsXPort = False Or IncludeXPorts = True Then

                    If Heading Then
                        ErrorMsg += AddColumnSeparator("Component ID")
                        ErrorMsg += "Cavity Name" & vbNewLine
                        ErrorMsg += LongLineString & vbNewLine
                        Heading = False
                    End If

                    ' Any listed entry sets IssuesFound, which keeps the bolding pass in
                    ' CreateReport enabled.
                    ErrorMsg += AddColumnSeparator(ComponentID) & DesignCavityColl(ComponentID).CavityName & vbNewLine
                    IssuesFound = True
                    CheckPass = True

                End If

            End If

        Next


        Try
            ' Collect information where to start bold print

            BoldLineColl.Add(oTextBox.Lines.Length)

        Catch ex As Exception

        End Try

        If oTextBox.Text.Trim() <> String.Empty Then
            oTextBox.Text &= vbNewLine
        End If

        If CheckPass Then
            oTextBox.Text &= ErrorMsg

        Else
            ErrorMsg += " No Issues Found" & vbNewLine
            ErrorMsg += LongLineString & vbNewLine
            ErrorMsg += vbNewLine
            oTextBox.Text &= ErrorMsg

        End If


    End Sub

    ''' <summary>
    ''' Uppercases with a fixed culture built from culture identifier 1, so both sides of each
    ''' comparison use the same casing rules whatever the current culture. A Nothing input throws.
    ''' </summary>
    Public Function UCaseN(ByVal Input As String) As String
        Return Input.ToUpper(New System.Globalization.CultureInfo(1))
    End Function


    ''' <summary>
    ''' Appends a Wrong Net Name, Wrong Port Type or Wrong Flow section that compares, port by port,
    ''' the schematic value with the design value for each component ID in both collections. Each
    ''' mismatch row gives the port label, the model (design) value and the schematic value. Any
    ''' PropType outside the three exits before writing.
    ''' </summary>
    Private Sub NetMismatchList(ByRef oTextBox As RichTextBox, ByRef BoldLineColl As Collection, ByVal PropType As PortProp)
        Dim nPAN2, nPAN1 As String

        Dim CheckPass As Boolean = False
        Dim ErrorMsg As String = String.Empty
        Dim ErrType As String

        If PropType = PortProp.NetName Then
            ErrType = "Net Name"
        ElseIf PropType = PortProp.Type Then
            ErrType = "Port Type"
        ElseIf PropType = PortProp.Flow Then
            ErrType = "Flow"
        Else
            Exit Sub
        End If

        ErrorMsg += "Wrong " & ErrType & vbNewLine
        ErrorMsg += LongLineString & vbNewLine

        Dim Heading As Boolean = True

        ' IDs missing from either collection are skipped here; design-only IDs are what
        ' ExtraCavitiesList reports.
        For Each ComponentID As String In SchematicCavityCompIDList

            If DesignCavityColl.Contains(ComponentID) And SchematicCavityColl.Contains(ComponentID) Then

                Dim oSCav As mCavityFP = SchematicCavityColl(ComponentID)
                Dim oDCav As mCavityFP = DesignCavityColl(ComponentID)

                Dim iSPortCount As Integer = 0
                Dim iDPortCount As Integer = 0
                Dim oDPort
                Dim oSPortMain As Object
                Dim strPPortNetName, strSPortNetName As String


                oSPortMain = oSCav.ParentCavity

                ' The design cavity is chosen by the schematic main cavity's PAN, so it may be a
                ' child of the design footprint rather than its main cavity.
                oDPort = oDCav.GetCavityByPAN(oSPortMain.PortApplicationName)

                ' Schematic PAN not found in the design: fall back to the design's main cavity
                If oDPort Is Nothing Then
                    oDPort = DesignCavityColl(ComponentID).ParentCavity
                End If

                ' Port count is 1 for Port or DH, NumberOfPorts for CV, and 0 for any other type;
                ' with a schematic count of 0 no main-cavity ports are compared.
                If UCaseN(oSPortMain.CavityType) = UCaseN("Port") Or UCaseN(oSPortMain.CavityType) = UCaseN("DH") Then
                    iSPortCount = 1
                ElseIf UCaseN(oSPortMain.CavityType) = UCaseN("CV") Then
                    iSPortCount = oSPortMain.NumberOfPorts
                End If

                If UCaseN(oDPort.CavityType) = UCaseN("Port") Or UCaseN(oDPort.CavityType) = UCaseN("DH") Then
                    iDPortCount = 1
                ElseIf UCaseN(oDPort.CavityType) = UCaseN("CV") Then
                    iDPortCount = oDPort.NumberOfPorts
                End If

                If iSPortCount > 0 Then
                    For iPort As Integer = 1 To iSPortCount

                        If PropType = PortProp.NetName Then
                            strSPortNetName = Trim(oSPortMain.GetPortNetName(iPort))

                        ElseIf PropType = PortProp.Type Then
                            strSPortNetName = Trim(oSPortMain.GetPortConnectionType(iPort))
                        ElseIf PropType = PortProp.Flow Then
                            ' The flow is rounded to three decimals and converted to text, so
                            ' 1.23456 and 1.2349 both compare as 1.235.
                            strSPortNetName = Math.Round(oSPortMain.GetPortFlow(iPort), 3)
                        End If
                        If strSPortNetName Is Nothing Then strSPortNetName = String.Empty
                        ' Blank values read as Undefined, so two blank values count as a match.
                        If strSPortNetName = String.Empty Then strSPortNetName = "Undefined"

                        ' When the design cavity has fewer ports, its value stays empty. That
                        ' never equals the schematic value, which is at least Undefined, so the
                        ' port is reported.
                        If iDPortCount < iPort Then
                            strPPortNetName = String.Empty
                        Else
                            If PropType = PortProp.NetName Then
                                strPPortNetName = Trim(oDPort.GetPortNetName(iPort))
                            ElseIf PropType = PortProp.Type Then
                                strPPortNetName = Trim(oDPort.GetPortType(iPort))
                            ElseIf PropType = PortProp.Flow Then
                                strPPortNetName = Math.Round(oDPort.GetPortFlow(iPort), 3)
                            End If
                            If strPPortNetName Is Nothing Then strPPortNetName = String.Empty
                            If strPPortNetName = String.Empty Then strPPortNetName = "Undefined"
                        End If

                        ' The label is the component ID, plus the design port's PAN when the
                        ' design entry is a footprint, plus -n when the schematic cavity has
                        ' several ports. For example, ID M1, PAN P1 and port 2 of 2 give M1-P1-2.
                        If oDCav.IsFootprint Then
                            nPAN1 = oSCav.ComponentID & "-" & oDPort.PortApplicationName
                        Else
                            nPAN1 = oSCav.ComponentID
                        End If
                        If iSPortCount > 1 Then
                            nPAN1 = nPAN1 & "-" & iPort

                        End If

                        If strSPortNetName <> strPPortNetName Then
                            If Heading Then
                                ErrorMsg += AddColumnSeparator("Cavities/Ports")
                                ErrorMsg += AddColumnSeparator(ErrType & " in Model ") & ErrType & " in Schematic" & vbNewLine
                                ErrorMsg += LongLineString & vbNewLine
                                Heading = False

                            End If

                            ErrorMsg += AddColumnSeparator(nPAN1) & AddColumnSeparator(strPPortNetName) & strSPortNetName & vbNewLine
                            IssuesFound = True
                            CheckPass = True

                        End If

                    Next

                End If

                ' Footprint children are then compared one PAN at a time, in the order
                ' StringSorter leaves the PAN list; the Heading flag is shared with the
                ' main-cavity pass.
                If oSCav.IsFootprint And Not oSCav.ChildCavities Is Nothing Then
                    'Create a temp collection 
                    Dim TempCollection As New List(Of String)
                    For Each objCavity As Object In oSCav.ChildCavities
                        TempCollection.Add(objCavity.PortApplicationName)

                    Next

                    ' Sorting the Temp Collection 

                    If TempCollection.Count > 1 Then
                        TempCollection.Sort(New StringSorter())
                    End If

                    For Each objCavity As String In TempCollection
                        Dim oSCavCk As Object
                        ' ChildCavities is looked up with the PAN string as its key.
                        If oSCav.ChildCavities.Contains(objCavity) Then
                            oSCavCk = oSCav.ChildCavities.Item(objCavity)
                        End If
                        Dim oDPortCk As Object = oDCav.GetCavityByPAN(objCavity)
                        ' A PAN with no design counterpart is skipped rather than reported.
                        If oDPortCk Is Nothing Then
                            Continue For

                        Else

                            iSPortCount = 0
                            iDPortCount = 0

                            If Not oSCavCk Is Nothing Then
                                If UCaseN(oSCavCk.CavityType) = UCaseN("Port") Or UCaseN(oSCavCk.CavityType) = UCaseN("DH") Then
                                    iSPortCount = 1
                                ElseIf UCaseN(oSCavCk.CavityType) = UCaseN("CV") Then
                                    iSPortCount = oSCavCk.NumberOfPorts
                                End If
                            End If
                            If Not oDPortCk Is Nothing Then
                                If UCaseN(oDPortCk.CavityType) = UCaseN("Port") Or UCaseN(oDPortCk.CavityType) = UCaseN("DH") Then
                                    iDPortCount = 1
                                ElseIf UCaseN(oDPortCk.CavityType) = UCaseN("CV") Then
                                    iDPortCount = oDPortCk.NumberOfPorts
                                End If
                            End If

                            If iSPortCount > 0 Then
                                For iPort As Integer = 1 To iSPortCount

                                    If PropType = PortProp.NetName Then
                                        strSPortNetName = Trim(oSCavCk.GetPortNetName(iPort))

                                    ElseIf PropType = PortProp.Type Then
                                        strSPortNetName = Trim(oSCavCk.GetPortConnectionType(iPort))
                                    ElseIf PropType = PortProp.Flow Then
                                        strSPortNetName = Math.Round(oSCavCk.GetPortFlow(iPort), 3)
                                    End If
                                    If strSPortNetName Is Nothing Then strSPortNetName = String.Empty
                                    If strSPortNetName = String.Empty Then strSPortNetName = "Undefined"

                                    If iDPortCount < iPort Then
                                        strPPortNetName = String.Empty
                                    Else
                                        If PropType = PortProp.NetName Then
                                            strPPortNetName = Trim(oDPortCk.GetPortNetName(iPort))
                                        ElseIf PropType = PortProp.Type Then
                                            strPPortNetName = Trim(oDPortCk.GetPortType(iPort))
                                        ElseIf PropType = PortProp.Flow Then
                                            strPPortNetName = Math.Round(oDPortCk.GetPortFlow(iPort), 3)
                                        End If
                                        If strPPortNetName Is Nothing Then strPPortNetName = String.Empty
                                        If strPPortNetName = String.Empty Then strPPortNetName = "Undefined"
                                    End If

                                    ' Child labels always include the PAN, so M1 with child P2 and
                                    ' two ports gives M1-P2-1 and M1-P2-2.
                                    nPAN2 = oSCav.ComponentID & "-" & objCavity
                                    If iSPortCount > 1 Then
                                        nPAN2 = nPAN2 & "-" & iPort
                                    End If

                                    If strSPortNetName <> strPPortNetName Then
                                        If Heading Then
                                            ErrorMsg += AddColumnSeparator("Cavities/Ports")
                                            ErrorMsg += AddColumnSeparator(ErrType & " in Model ") & ErrType & " in Schematic" & vbNewLine
                                            ErrorMsg += LongLineString & vbNewLine
                                            Heading = False

                                        End If

                                        ErrorMsg += AddColumnSeparator(nPAN2) & AddColumnSeparator(strPPortNetName) & strSPortNetName & vbNewLine
                                        IssuesFound = True
                                        CheckPass = True

                                    End If

                                Next

                            End If

                            ' In VB, a Dim without an initializer inside a loop keeps its value
                            ' between iterations, so both are cleared before the next PAN.
                            oSCavCk = Nothing
                            oDPortCk = Nothing

                        End If

                    Next

                End If

            End If
        Next

        ' Same bold-position rule as ExtraCavitiesList: the section heading lands on the recorded
        ' line.
        Try
            ' Collect information where to start bold print

            BoldLineColl.Add(oTextBox.Lines.Length)

        Catch ex As Exception

        End Try

        If oTextBox.Text.Trim() <> String.Empty Then
            oTextBox.Text &= vbNewLine
        End If

        If CheckPass Then
            oTextBox.Text &= ErrorMsg
        Else
            ErrorMsg += " No Issues Found" & vbNewLine
            ErrorMsg += LongLineString & vbNewLine
            ErrorMsg += vbNewLine
            oTextBox.Text &= ErrorMsg
        End If

    End Sub

    ''' <summary>
    ''' Pads a net list column: up to 8 characters gets two tabs, 9 to 15 one tab, and 16 or more
    ''' nothing. For example, "N1" becomes "N1" plus two tabs.
    ''' </summary>
    Public Function AddNetListColumnSeparator(ByVal PreviousColumnText As String) As String

        If PreviousColumnText.Length <= 8 Then
            Return PreviousColumnText & vbTab + vbTab
        ElseIf PreviousColumnText.Length < 16 Then
            Return PreviousColumnText & vbTab
        Else
            Return PreviousColumnText
        End If

    End Function

    ''' <summary>
    ''' Pads an external port column: under 8 characters gets a tab, 8 to 15 three spaces, and
    ''' longer text is left unchanged. A Nothing input falls through and returns Nothing, which
    ''' &amp; joins as an empty string.
    ''' </summary>
    Public Function AddExtPortColumnSeparator(ByVal PreviousColumnText As String) As String
        If Not PreviousColumnText Is Nothing Then

            If PreviousColumnText.Length < 8 Then
                Return PreviousColumnText & vbTab
            ElseIf PreviousColumnText.Length < 16 Then
                Return PreviousColumnText & "   "
            Else
                Return PreviousColumnText
            End If
        Else

        End If
    End Function


    ''' <summary>
    ''' Pads a column. Blank or whitespace-only text gets a tab, 1 or 2 characters a tab and a
    ''' space, 3 to 7 a tab, 8 to 15 three spaces, and longer text nothing. For example, "CV" gets a
    ''' tab and a space, while two spaces get only a tab. A Nothing input throws at Trim.
    ''' </summary>
    Public Function AddColumnSeparator(ByVal PreviousColumnText As String) As String

        If PreviousColumnText.Trim() = "" Then
            Return PreviousColumnText & vbTab
        ElseIf PreviousColumnText.Length < 3 Then
            Return PreviousColumnText & vbTab & " "
        ElseIf PreviousColumnText.Length < 8 Then
            Return PreviousColumnText & vbTab
        ElseIf PreviousColumnText.Length < 16 Then
            Return PreviousColumnText & "   "
        Else
            Return PreviousColumnText
        End If

    End Function


    ''' <summary>
    ''' Comparer passed to List.Sort for the child PAN list in NetMismatchList.
    ''' </summary>
    Private Class StringSorter
        Implements IComparer(Of String)

        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements IComparer(Of String).Compare
        End Function


    End Class


    ''' <summary>
    ''' Resets the non-preferred construction port panel: it clears the rows, hides the grid, sets
    ''' the title and, with IssueFound False, fixes the panel height at 43.
    ''' </summary>
    Private Sub XPortListReportInGrid(ByRef NonPrefferedConsPort As ShowReportUserControl)

        NonPrefferedConsPort.ShowReportDatagrid.Rows.Clear()

        Dim IssueFound As Boolean = False


        NonPrefferedConsPort.Visible = True
        NonPrefferedConsPort.ShowReportDatagrid.Visible = False

        NonPrefferedConsPort.PnlTitlename.BackColor = System.Drawing.SystemColors.Control

        NonPrefferedConsPort.lblTitle.Text = " Non-Preferred Construction Ports"

        NonPrefferedConsPort.IssuesFound = IssueFound
        ' A flagged panel would size to its grid's preferred height less 16, as the other panels
        ' do.
        If IssueFound Then
            NonPrefferedConsPort.Height = NonPrefferedConsPort.ShowReportDatagrid.Top + NonPrefferedConsPort.ShowReportDatagrid.PreferredSize.Height - 16
        Else
            NonPrefferedConsPort.Height = 43
        End If




    End Sub

    ''' <summary>
    ''' On close, deletes the temporary report file if present and disposes DummyRTBox, then
    ''' disposes the shared instance and the form and forces a garbage collection. Errors in the
    ''' first block are swallowed; when disposal in the second block throws, myInstance is still set
    ''' to Nothing.
    ''' </summary>
    Private Sub frmCheckDesign4Schematic_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Dim strtempFIleDir As String
        Try
            strtempFIleDir = My.Computer.FileSystem.SpecialDirectories.Temp
            ' Avoids a doubled separator when the temp path already ends in a backslash.
            If strtempFIleDir.EndsWith("\") = True Then
                strtempFIleDir = strtempFIleDir & "MDTools Schematic Check Report.wri"
            Else
                strtempFIleDir = strtempFIleDir & "\MDTools Schematic Check Report.wri"
            End If
            If My.Computer.FileSystem.FileExists(strtempFIleDir) = True Then
                My.Computer.FileSystem.DeleteFile(strtempFIleDir)
            End If
            If Not DummyRTBox Is Nothing Then
                DummyRTBox.Dispose()
                DummyRTBox = Nothing
            End If
        Catch ex As Exception
        End Try

        Try
            myInstance.Dispose()
            myInstance = Nothing
            Me.Dispose()
            System.GC.Collect()
        Catch exp As Exception
            myInstance = Nothing
            System.GC.Collect()
        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Turns a face bitmask (Top 1, Front 2, Bottom 4, Left 8, Right 16, Back 32) into comma-joined
    ''' localized face names, in the order Top, Bottom, Front, Back, Left, Right. 0 and 63 both give
    ''' All. For example, 5 is 1 + 4, so IsPreferedFace passes Top and Bottom and the result is
    ''' "Top,Bottom".
    ''' </summary>
    Private Function GetNewFaceName(ByVal Index As Integer) As String

        Dim CLary As Integer = Index Mod 2

        If Index = 63 Or Index = 0 Then
            Return resManager.GetString("All")
        Else

            Dim OutputStr As String = String.Empty
            If IsPreferedFace(Index, resManager.GetString("Top")) Then
                OutputStr &= resManager.GetString("Top")
            End If

            If IsPreferedFace(Index, resManager.GetString("Bottom")) Then

                If OutputStr.Trim() = "" Then
                    OutputStr &= resManager.GetString("Bottom")
                Else
                    OutputStr &= "," & resManager.GetString("Bottom")
                End If

            End If

            If IsPreferedFace(Index, resManager.GetString("Front")) Then

                If OutputStr.Trim() = "" Then
                    OutputStr &= resManager.GetString("Front")
                Else
                    OutputStr &= "," & resManager.GetString("Front")
                End If
            End If

            If IsPreferedFace(Index, resManager.GetString("BackMDTools")) Then

                If OutputStr.Trim() = "" Then
                    OutputStr &= resManager.GetString("BackMDTools")
                Else
                    OutputStr &= "," & resManager.GetString("BackMDTools")
                End If

            End If

            If IsPreferedFace(Index, resManager.GetString("LeftMDTools")) Then

                If OutputStr.Trim() = "" Then
                    OutputStr &= resManager.GetString("LeftMDTools")
                Else
                    OutputStr &= "," & resManager.GetString("LeftMDTools")
                End If
            End If

            If IsPreferedFace(Index, resManager.GetString("RightMDTools")) Then

                If OutputStr.Trim() = "" Then
                    OutputStr &= resManager.GetString("RightMDTools")
                Else
                    OutputStr &= "," & resManager.GetString("RightMDTools")
                End If

            End If

            Return OutputStr

        End If

    End Function

    ''' <summary>
    ''' Decides one face by peeling weights off the mask. The low bit decides Top, then 32, 16, 8, 4
    ''' and 2 are tested in turn, and the named face returns at its own weight. For 10 and Front: 10
    ''' is even and below 32 and 16, 10 − 8 = 2, 2 is below 4, 2 − 2 ≥ 0, so Front is True. An
    ''' unmatched face name returns False.
    ''' </summary>
    Private Function IsPreferedFace(ByVal FPIndex As Integer, ByVal FaceName As String) As Boolean

        Dim CLary As Integer = FPIndex Mod 2


        If CLary = 0 Then  'reverse probing  0,2,4,8,16,32
            If FaceName.ToUpper = resManager.GetString("Top").ToUpper Then
                Return False
            End If

        Else 'frontprobe
            ' Removing the Top bit leaves only the higher weights for the checks below.
            FPIndex -= 1
            If FaceName.ToUpper = resManager.GetString("Top").ToUpper Then
                Return True
            End If

        End If

        If (FPIndex - 32) >= 0 Then
            If FaceName.ToUpper = resManager.GetString("BackMDTools").ToUpper Then
                Return True
            End If
            FPIndex -= 32
        Else
            If FaceName.ToUpper = resManager.GetString("BackMDTools").ToUpper Then
                Return False
            End If

        End If

        If (FPIndex - 16) >= 0 Then
            If FaceName.ToUpper = resManager.GetString("RightMDTools").ToUpper Then
                Return True
            End If
            FPIndex -= 16
        Else
            If FaceName.ToUpper = resManager.GetString("RightMDTools").ToUpper Then
                Return False
            End If

        End If

        If (FPIndex - 8) >= 0 Then
            If FaceName.ToUpper = resManager.GetString("LeftMDTools").ToUpper Then
                Return True
            End If
            FPIndex -= 8
        Else
            If FaceName.ToUpper = resManager.GetString("LeftMDTools").ToUpper Then
                Return False
            End If

        End If

        If (FPIndex - 4) >= 0 Then
            If FaceName.ToUpper = resManager.GetString("Bottom").ToUpper Then
                Return True
            End If
            FPIndex -= 4
        Else
            If FaceName.ToUpper = resManager.GetString("Bottom").ToUpper Then
                Return False
            End If
        End If

        If (FPIndex - 2) >= 0 Then
            If FaceName.ToUpper = resManager.GetString("Front").ToUpper Then
                Return True
            End If

            FPIndex -= 2

        Else
            If FaceName.ToUpper = resManager.GetString("Front").ToUpper Then
                Return False
            End If

        End If

    End Function


    ''' <summary>
    ''' Names a face only for an exact single-bit value; any other value, including 0, 63 and
    ''' combinations such as 3, gives All. Results are localized strings in upper case.
    ''' </summary>
    Private Function jPreferredFaces(ByVal intFaces As Integer) As String

        'Faces = Top = 1, Front = 2, Bottom = 4, Left = 8, Right = 16, Back = 32, All = 63

        If intFaces = 32 Then
            Return resManager.GetString("Back").ToUpper
        ElseIf intFaces = 16 Then
            Return resManager.GetString("Right").ToUpper
        ElseIf intFaces = 8 Then
            Return resManager.GetString("Left").ToUpper
        ElseIf intFaces = 4 Then
            Return resManager.GetString("Bottom").ToUpper
        ElseIf intFaces = 2 Then
            Return resManager.GetString("Front").ToUpper
        ElseIf intFaces = 1 Then
            Return resManager.GetString("Top").ToUpper
        Else
            Return resManager.GetString("All").ToUpper
        End If

    End Function

    ''' <summary>
    ''' Maps the face letters A to F to Top, Front, Bottom, Left, Right and Back, without regard to
    ''' case; any other input gives an empty string. The letters follow the bit weights 1 to 32 used
    ''' in IsOnPreferredFace.
    ''' </summary>
    Private Function FaceIDToName(ByVal FaceID As String) As String
        Select Case UCaseN(FaceID)
            Case "A"
                Return "Top"
            Case "B"
                Return "Front"
            Case "C"
                Return "Bottom"
            Case "D"
                Return "Left"
            Case "E"
                Return "Right"
            Case "F"
                Return "Back"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Writes DummyRTBox as rich text to a fixed-name file in the temp folder, replacing any
    ''' earlier copy, and opens it in WordPad; any error is shown in a message box.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Dim strtempFIleDir As String

        Try
            strtempFIleDir = My.Computer.FileSystem.SpecialDirectories.Temp
            If strtempFIleDir.EndsWith("\") = True Then
                strtempFIleDir = strtempFIleDir & "Export to MDTools Report.wri"
            Else
                strtempFIleDir = strtempFIleDir & "\Export to MDTools Report.wri"
            End If
            If My.Computer.FileSystem.FileExists(strtempFIleDir) = True Then
                My.Computer.FileSystem.DeleteFile(strtempFIleDir)
            End If
            DummyRTBox.SaveFile(strtempFIleDir, RichTextBoxStreamType.RichText)
            System.Windows.Forms.Application.DoEvents()
            ' The path is quoted so a temp folder containing spaces reaches WordPad as one
            ' argument.
            Process.Start("WordPad.exe", """" + strtempFIleDir + """")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, DIALOGBOXCAPTION)
        End Try

    End Sub

    ''' <summary>
    ''' Saves DummyRTBox as rich text under the drawing's own name. A trailing .dwg in any case is
    ''' dropped and _Schematic_Check_Report.wri appended, so Block.DWG becomes
    ''' Block_Schematic_Check_Report.wri. Any error ends the method silently.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim strExcelFileDir As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Name
        Try
            Dim chrLen As Integer = strExcelFileDir.Length()
            If UCase(Strings.Right(strExcelFileDir, 4)) = UCase(".dwg") Then
                chrLen = chrLen - 4
            End If
            strExcelFileDir = strExcelFileDir.Substring(0, chrLen)
            strExcelFileDir = strExcelFileDir + "_Schematic_Check_Report.wri"
            DummyRTBox.SaveFile(strExcelFileDir, RichTextBoxStreamType.RichText)

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the face letter (A Top through F Back) is in the mask, and also when the
    ''' mask is 0 or less, 63 or more, or the letter is blank. Each step tests the highest remaining
    ''' weight, then reduces the mask with Mod; letters are matched case-sensitively. For mask 10
    ''' and D, 10 Mod 16 = 10 ≥ 8 gives True; for A, 10 Mod 2 = 0 gives False.
    ''' </summary>
    Public Function IsOnPreferredFace(ByVal faceName As String, ByVal intPreferredFaces As Integer) As Boolean
        'Faces = Top = 1, Front = 2, Bottom = 4, Left = 8, Right = 16, Back = 32, All = 63

        If intPreferredFaces <= 0 Then Return True
        If intPreferredFaces >= 63 Then Return True
        If faceName.Trim() = String.Empty Then Return True

        If intPreferredFaces >= 32 And faceName = "F" Then
            Return True
        End If

        intPreferredFaces = intPreferredFaces Mod 32
        If intPreferredFaces >= 16 And faceName = "E" Then
            Return True
        End If

        intPreferredFaces = intPreferredFaces Mod 16
        If intPreferredFaces >= 8 And faceName = "D" Then
            Return True
        End If

        intPreferredFaces = intPreferredFaces Mod 8
        If intPreferredFaces >= 4 And faceName = "C" Then
            Return True
        End If

        intPreferredFaces = intPreferredFaces Mod 4
        If intPreferredFaces >= 2 And faceName = "B" Then
            Return True
        End If

        intPreferredFaces = intPreferredFaces Mod 2
        If intPreferredFaces = 1 And faceName = "A" Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' A second FormClosed handler; the IsNot Nothing check makes it do nothing once the slot is
    ''' already cleared.
    ''' </summary>
    Private Sub frmCheckDesign4Schematic_FormClosed1(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If myInstance IsNot Nothing Then
            myInstance.Dispose()
            myInstance = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Buttons stay disabled while CreateReport runs. The inner Try lets View and Save be enabled
    ''' even when the report build throws, and the labels switch to localized text afterwards.
    ''' </summary>
    Private Sub frmCheckDesign4Schematic_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            LabelStatus1.Text = String.Empty
            LabelStatus1.Visible = True
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            btnView.Enabled = False
            btnSave.Enabled = False
            IssuesFound = False

            Try
                CreateReport()
            Catch ex As Exception
            End Try

            btnView.Enabled = True
            btnSave.Enabled = True

            cmdCancel.Text = resManager.GetString("Close")
            LabelStatus1.Text = resManager.GetString("CompletedExcel")
            ProgressBar1.Value = 100
            LabelStatus1.Visible = False
            ProgressBar1.Visible = False
            ToolTip1.SetToolTip(btnView, resManager.GetString("ViewInATextFile"))
        Catch ex As Exception
        End Try

    End Sub

    Private Sub cmdCancel_Click_1(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selects which port property NetMismatchList compares; any other value makes it exit.
    ''' </summary>
    Private Enum PortProp
        NetName
        Type
        Flow
    End Enum
    ''' <summary>
    ''' Must be called before the form is constructed, because the constructor and every report
    ''' method read resManager.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Stores the manifold, net list and emboss texts that ComponentReportInGrid and
    ''' GetStampingText read when Load builds the report.
    ''' </summary>
    Public Sub New(objManifold As Manifold, ONetList As SelsaRen.NetLists, oEmbossTextCollHI As Collection)

        ' This call is required by the Windows Form Designer
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ' The caption read here titles the error message boxes shown by btnView.
        objManifoldHI = objManifold
        Netlist = ONetList
        EmbossTextCollHI = oEmbossTextCollHI
        DIALOGBOXCAPTION = resManager.GetString("ExportToMDTools")
    End Sub
End Class
