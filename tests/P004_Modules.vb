Imports System.IO
Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol

''' <summary>
''' The command modules that 004's commands create: each refused behind the licence check, and each
''' job as its command starts it past the check, on a drawing whose symbols the insert (015) placed.
''' </summary>
Public Class P004_Modules
    Implements IClassFixture(Of DataServiceFixture)

    Public Sub New(ByVal fixture As DataServiceFixture)
        NewDrawing()
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Host.Load(GetType(HyDrawCAD.HyDrawCommands).Assembly.Location)
    End Sub

    Private Shared Function Answer(ParamArray Answers() As String) As StringWriter
        HostIO.In = New StringReader(String.Join(vbLf, Answers) & vbLf)
        Dim Output As New StringWriter()
        HostIO.Out = Output
        Return Output
    End Function

    Private Shared Function Valve(ByVal doc As Document) As ObjectId
        Dim SymbolID As ObjectId
        Assert.True(P015_HyDrawCADInsertSymbol.InsertValve(SymbolID, "", "100,50"))
        Return SymbolID
    End Function

    Private Shared Function ModelSpace(Of T As Entity)(ByVal doc As Document) As List(Of T)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForRead)
            Return ms.Cast(Of ObjectId).Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), T)).Where(Function(e) e IsNot Nothing).ToList()
        End Using
    End Function

    Private Shared Function Attribute(ByVal br As BlockReference, ByVal Tag As String) As String
        Using tr As Transaction = br.Database.TransactionManager.StartTransaction()
            Return br.AttributeCollection.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)).
                Where(Function(a) a.Tag = Tag).Select(Function(a) a.TextString).FirstOrDefault()
        End Using
    End Function

    ''' <summary>Runs the job with the drawing's settings changed, and puts the settings file back.</summary>
    Private Shared Sub WithSettings(ByVal doc As Document, ByVal Change As Action(Of HyDrawCAD2021_Utility.Settings), ByVal Job As Action)
        Dim SettingsFile As String = New HyDrawCAD2021_Utility.CUtility().SettingsFile
        Dim Saved As Byte() = File.ReadAllBytes(SettingsFile)
        Try
            Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(doc)
            Change(oSettings)
            HyDrawCAD2021_Utility.CUtility.SaveData(oSettings, doc)
            Job()
        Finally
            File.WriteAllBytes(SettingsFile, Saved)
        End Try
    End Sub

    ''' <summary>
    ''' The modules' commands as a user starts them: each licensed one refused with the licence's message,
    ''' the drawing unchanged; the palettes that are no longer used are not made.
    ''' </summary>
    <Fact>
    Public Sub EveryModulesCommandIsRefusedWithoutALicence()
        Dim doc As Document = NewDrawing()
        Valve(doc)
        Dim Before As String = Run("LIST")
        Dim Refused As String = New RenneRo.ResManager().GetString("LicenseCheckoutFailed")
        For Each Command As String In {"InsertTitleBlock", "EditTitleBlock", "CollateDocs", "CollateCADFiles", "UpdateFromExcel", "ConvertToHydraw", "HyDrawUpdateDrawing"}
            Assert.Contains(Refused, Run(Command, "A", "all", "/tmp", "Pump"))
        Next
        For Each Command As String In {"ManageComponents", "ManagePorts", "ManageSubSystems"}
            Assert.Equal("", Run(Command))
        Next
        Assert.Null(HyDrawCAD_ManageSymbols.VESTCommands.mypalete)
        Assert.Equal(Before, Run("LIST"))
    End Sub

    ''' <summary>
    ''' InsertTitleBlock past its check: the template of the size chosen (the shipped one, named in the
    ''' settings for size A) is placed, its values asked for; a second insert replaces the first, and
    ''' EditTitleBlock changes a value and keeps the others.
    ''' </summary>
    <Fact>
    Public Sub TheTitleBlockOfTheChosenSizeIsInsertedOnceAndItsValuesEdited()
        Dim doc As Document = NewDrawing()
        Dim oTitleBlock As New HyDrawCAD_TitleBlock.ClsHyDrawTitleBlock
        Dim Output As StringWriter = Answer("B", "A", "Lift circuit", "D-100", "", "", "")
        Assert.True(oTitleBlock.InsertTitleBlock(doc))
        Assert.Contains("Invalid option keyword", Output.ToString())
        Answer("A", "Press circuit", "", "", "", "")
        Assert.True(oTitleBlock.InsertTitleBlock(doc))
        Dim Blocks As List(Of BlockReference) = ModelSpace(Of BlockReference)(doc)
        Assert.Equal({"HyDraw Border", "HyDraw Title Block"}, Blocks.Select(Function(b) b.Name).OrderBy(Function(n) n).ToArray())
        Dim TitleBlock As BlockReference = Blocks.First(Function(b) b.Name = "HyDraw Title Block")
        Assert.Equal("Press circuit", Attribute(TitleBlock, "TITLE"))
        Answer("", "D-200", "", "", "")
        Assert.True(oTitleBlock.EditTitleBlock(doc))
        Assert.Equal("Press circuit", Attribute(TitleBlock, "TITLE"))
        Assert.Equal("D-200", Attribute(TitleBlock, "DRAWING_NO"))
    End Sub

    <Fact>
    Public Sub WithoutATemplateForItsSizeOrATitleBlockNothingIsPlacedOrEdited()
        Dim doc As Document = NewDrawing()
        WithSettings(doc, Sub(s)
                              s.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric
                              s.TitleMMSize = "A4@;A3@"
                          End Sub,
                     Sub()
                         Dim Output As StringWriter = Answer()
                         Assert.False(New HyDrawCAD_TitleBlock.ClsHyDrawTitleBlock().InsertTitleBlock(doc))
                         Assert.False(New HyDrawCAD_TitleBlock.ClsHyDrawTitleBlock().EditTitleBlock(doc))
                         Assert.Contains("Title Block is not assigned for", Output.ToString())
                         Assert.Contains("There is no Hydraw title block in the drawing", Output.ToString())
                         Assert.Empty(ModelSpace(Of BlockReference)(doc))
                     End Sub)
    End Sub

    ''' <summary>
    ''' CollateDocs and CollateCADFiles past their check: the files linked to the valve (as the insert
    ''' keeps them: name and folder) are copied once into the folder; a file that is not there is named.
    ''' </summary>
    <Fact>
    Public Sub TheLinkedDocumentsOrCADFilesOfTheSelectedSymbolsAreCopiedIntoOneFolder()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = Valve(doc)
        Dim Source As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "P004Linked" & Guid.NewGuid().ToString("N"))).FullName
        File.WriteAllText(Path.Combine(Source, "valve.pdf"), "data sheet")
        File.WriteAllText(Path.Combine(Source, "valve.step"), "solid")
        Dim Linked As String = "<LinkedData><LinkedDocuments><LinkedDocument FolderPath=""" & Source & """ FileName=""valve.pdf""/>" &
            "<LinkedDocument FolderPath=""" & Source & """ FileName=""gone.pdf""/></LinkedDocuments>" &
            "<LinkedGeometries><LinkedDocument FolderPath=""" & Source & """ FileName=""valve.step""/></LinkedGeometries></LinkedData>"
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim br As Entity = tr.GetObject(SymbolID, OpenMode.ForWrite)
            Dim Xml As XDocument = XDocument.Parse(SymbolProperty.GetStrFromBuffer(New SymbolProperty(doc).GetXRecordData(br)))
            Xml.Root.Elements("LinkedData").Remove()
            Xml.Root.Add(XElement.Parse(Linked))
            SymbolProperty.AddXRecordData(tr, br, SymbolProperty.GetBufferFromString(Xml.ToString(), "VESTHyDraw"))
            tr.Commit()
        End Using
        Dim Folder As String = Path.Combine(Source, "collated")
        Dim Output As StringWriter = Answer()
        Dim Symbols As New ObjectIdCollection({SymbolID, SymbolID})
        Assert.Equal({"valve.pdf"}, New HyDrawCAD_Collate.CollateDocuments().CollateFiles(doc, Symbols, False, Folder).ToArray())
        Assert.Contains(Path.Combine(Source, "gone.pdf").Replace("/", "\"), Output.ToString().Replace("/", "\"))
        Assert.Equal({"valve.step"}, New HyDrawCAD_Collate.CollateDocuments().CollateFiles(doc, Symbols, True, Folder).ToArray())
        Assert.Equal({"valve.pdf", "valve.step"}, Directory.GetFiles(Folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        Assert.Equal("data sheet", File.ReadAllText(Path.Combine(Folder, "valve.pdf")))
    End Sub

    ''' <summary>
    ''' UpdateFromExcel past its check: the row of the valve's model code in the ERP workbook's data
    ''' sheet fills the properties that the configuration beside it maps, shown in its attributes;
    ''' a model the sheet lacks is named and kept.
    ''' </summary>
    <Fact>
    Public Sub TheSymbolsPropertiesAreFilledFromTheERPWorkbookRowOfTheirModel()
        Dim doc As Document = NewDrawing()
        Dim Listed As ObjectId = Valve(doc)
        Dim Unlisted As ObjectId = Valve(doc)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim oSymbolProperty As New SymbolProperty(doc)
            Dim br As Entity = tr.GetObject(Unlisted, OpenMode.ForWrite)
            Dim md As HyDrawSystem.Properties = oSymbolProperty.ReadSymbolProperties(br, "ModelData")
            md.GetPropertyByInternalName("ModelCode").Value = "FV-99"
            oSymbolProperty.SaveSymbolProperties(br, md, "ModelData")
            tr.Commit()
        End Using
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "P004ERP" & Guid.NewGuid().ToString("N"))).FullName
        Using package As New OfficeOpenXml.ExcelPackage(New FileInfo(Path.Combine(Folder, "Parts.xlsx")))
            Dim sheet As OfficeOpenXml.ExcelWorksheet = package.Workbook.Worksheets.Add("Stock")
            sheet.Cells("A1").Value = "Code" : sheet.Cells("B1").Value = "Cost" : sheet.Cells("C1").Value = "Vendor"
            sheet.Cells("A2").Value = "CYL-50" : sheet.Cells("B2").Value = "80"
            sheet.Cells("A3").Value = "fv-43-24dc" : sheet.Cells("B3").Value = "412.5" : sheet.Cells("C3").Value = "Northwind"
            package.Save()
        End Using
        File.WriteAllText(Path.Combine(Folder, "ERPServiceConfiguration.xml"),
            "<ERPPropertiesList DataSheetName=""Stock"" ModelCodeOrPartNoColumn=""Code""><ERPProperties>" &
            "<ERPProperty DisplayName=""Price"" InternalName=""Price"" ColumnName=""Cost""/>" &
            "<ERPProperty DisplayName=""Supplier"" InternalName=""Supplier"" ColumnName=""Vendor""/></ERPProperties></ERPPropertiesList>")
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        Dim SavedPath As String = oUtility.ERPPath
        Try
            oUtility.ERPPath = Path.Combine(Folder, "Parts.xlsx")
            oUtility.ERPSearchUsingModelCode = True
            Dim Output As StringWriter = Answer()
            Dim Updated As ObjectIdCollection = New HyDrawCAD_ERPInterface.clsERPInterface().RefreshERPproperties(doc)
            Assert.Equal({Listed}, Updated.Cast(Of ObjectId).ToArray())
            Assert.Contains("FV-99", Output.ToString())
        Finally
            oUtility.ERPPath = SavedPath
        End Try
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim oSymbolProperty As New SymbolProperty(doc)
            Dim md As HyDrawSystem.Properties = oSymbolProperty.ReadSymbolProperties(tr.GetObject(Listed, OpenMode.ForRead), "ModelData")
            Assert.Equal("412.5", md("Price").Value)
            Assert.Equal("Northwind", md("Supplier").Value)
            Assert.Equal("FV-43-24DC", md("ModelCode").Value)
            Assert.False(oSymbolProperty.ReadSymbolProperties(tr.GetObject(Unlisted, OpenMode.ForRead), "ModelData").PropertyExists("Supplier"))
        End Using
    End Sub

    ''' <summary>
    ''' ConvertToHydraw past its check: a plain block becomes a symbol of the library's type, as the
    ''' insert marks one; a symbol already, or a type the library lacks, changes nothing.
    ''' </summary>
    <Fact>
    Public Sub APlainBlockBecomesASymbolOfALibraryComponentType()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = Valve(doc)
        Dim PlainID As ObjectId
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite)
            Dim def As New BlockTableRecord() With {.Name = "MYPUMP"}
            bt.Add(def)
            tr.AddNewlyCreatedDBObject(def, True)
            Dim br As New BlockReference(New Point3d(10, 10, 0), def.ObjectId)
            CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
            PlainID = br.ObjectId
            tr.Commit()
        End Using
        Dim oConvert As New HyDrawCAD_ConvertToHydraw.ClsConvertToHydraw
        Dim Output As StringWriter = Answer()
        Assert.Equal(0, oConvert.ConvertSymbols(doc, New ObjectIdCollection({PlainID}), "Widget").Count)
        Assert.Contains("Widget", Output.ToString())
        Assert.Equal({PlainID}, oConvert.ConvertSymbols(doc, New ObjectIdCollection({PlainID, SymbolID}), "Pump").Cast(Of ObjectId).ToArray())
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim oSymbolProperty As New SymbolProperty(doc)
            Dim Plain As Entity = tr.GetObject(PlainID, OpenMode.ForRead)
            Assert.True(oSymbolProperty.IsValidSymbol(Plain))
            Assert.Equal("Pump", oSymbolProperty.GetComponentType(Plain))
            Assert.Equal("Pump", oSymbolProperty.ReadSymbolProperties(Plain, "InternalProperties")("ComponentType").Value)
            Assert.Equal("Directional Valve", oSymbolProperty.GetComponentType(tr.GetObject(SymbolID, OpenMode.ForRead)))
        End Using
    End Sub

    ''' <summary>
    ''' HyDrawUpdateDrawing past its check: ports of an earlier release (no PORT_TYPE) get the
    ''' attributes of the library's port and their symbol is handed on; a drawing of this release
    ''' hands on none.
    ''' </summary>
    <Fact>
    Public Sub ThePortsOfAnOldDrawingTakeTheLibrarysPortAttributes()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId = Valve(doc)
        Dim Current As New HyDrawCAD_UpdateDrawing.ClsUpdateDrawing
        Answer()
        Current.UpdateDrawingPorts(doc)
        Assert.Equal(0, Current.GetSymbolCollection().Count)
        Dim PortTypes As Func(Of Integer) = Function()
                                                 Using tr As Transaction = doc.TransactionManager.StartTransaction()
                                                     Dim br As BlockReference = tr.GetObject(SymbolID, OpenMode.ForRead)
                                                     Return CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).
                                                         Select(Function(id) TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)).Where(Function(p) p IsNot Nothing).
                                                         Sum(Function(p) p.AttributeCollection.Cast(Of ObjectId).Count(Function(a) CType(tr.GetObject(a, OpenMode.ForRead), AttributeReference).Tag = "PORT_TYPE"))
                                                 End Using
                                             End Function
        Dim Ports As Integer = PortTypes()
        Assert.True(Ports > 0)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim br As BlockReference = tr.GetObject(SymbolID, OpenMode.ForRead)
            For Each id As ObjectId In CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim port As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                If port Is Nothing Then Continue For
                For Each a As ObjectId In port.AttributeCollection
                    Dim att As AttributeReference = tr.GetObject(a, OpenMode.ForRead)
                    If att.Tag = "PORT_TYPE" Then
                        att.UpgradeOpen()
                        att.Erase()
                    End If
                Next
            Next
            tr.Commit()
        End Using
        Assert.Equal(0, PortTypes())
        Dim Old As New HyDrawCAD_UpdateDrawing.ClsUpdateDrawing
        Old.UpdateDrawingPorts(doc)
        Assert.Equal({SymbolID}, Old.GetSymbolCollection().Cast(Of ObjectId).ToArray())
        Assert.Equal(Ports, PortTypes())
    End Sub

    ''' <summary>
    ''' The first start after installing (clsRibbonMenu) past the registry: the settings files of the
    ''' latest earlier release's folder are copied into this release's, each noted in Migration.log;
    ''' without Overwrite a file this release has is kept.
    ''' </summary>
    <Fact>
    Public Sub TheLatestEarlierReleasesSettingsAreMigrated()
        Dim SettingsPath As String = New HyDrawCAD2021_Utility.CUtility().LocalSettingsPath.Replace("\", "/")
        Dim Parent As String = Path.GetDirectoryName(SettingsPath)
        Dim Earlier As String = Path.Combine(Parent, "HyDraw CAD 2019")
        Dim Previous As String = Path.Combine(Parent, "HyDraw CAD 2020")
        Dim Units As String = Path.Combine(SettingsPath, "Units.xml")
        Dim Saved As Byte() = File.ReadAllBytes(Units)
        Try
            Assert.False(New HyDrawCAD_MigrateSettings.ClsMigration().IsPreviousCADVersionAvailable)
            Directory.CreateDirectory(Earlier)
            Directory.CreateDirectory(Previous)
            File.WriteAllText(Path.Combine(Earlier, "Units.xml"), "2019")
            File.WriteAllText(Path.Combine(Previous, "Units.xml"), "2020")
            File.WriteAllText(Path.Combine(Previous, "ProxySettings.dat"), "proxy")
            Dim oMigration As New HyDrawCAD_MigrateSettings.ClsMigration
            Assert.True(oMigration.IsPreviousCADVersionAvailable)
            File.Delete(Path.Combine(SettingsPath, "ProxySettings.dat"))
            Assert.Equal({"ProxySettings.dat"}, oMigration.MigrateSettings(False).ToArray())
            Assert.Equal(Saved, File.ReadAllBytes(Units))
            Assert.Equal({"ProxySettings.dat", "Units.xml"}, oMigration.MigrateSettings(True).OrderBy(Function(f) f).ToArray())
            Assert.Equal("2020", File.ReadAllText(Units))
            Assert.Contains("Hydraw CAD Unitconverter Units Setting File is successfully migrated", File.ReadAllText(Path.Combine(SettingsPath, "Migration.log")), StringComparison.OrdinalIgnoreCase)
        Finally
            File.WriteAllBytes(Units, Saved)
            File.Delete(Path.Combine(SettingsPath, "Migration.log"))
            Directory.Delete(Earlier, True)
            Directory.Delete(Previous, True)
        End Try
    End Sub

    ''' <summary>
    ''' ISOBuildingBlocks (no licence asked): the palette lists the library's element drawings; a
    ''' double-click inserts one at the point given. The symbol editor's palette (shown in the block
    ''' editor) hides itself and the building blocks.
    ''' </summary>
    <Fact>
    Public Sub TheISOBuildingBlocksAreListedAndOneIsInsertedAtThePointGiven()
        Dim doc As Document = NewDrawing()
        Assert.Equal("", Run("ISOBuildingBlocks"))
        Dim Visible As Func(Of String, Form) = Function(Name) System.Windows.Forms.Application.OpenForms.Cast(Of Form).Single(Function(f) f.Visible AndAlso f.Name = Name)
        Dim Elements As ListBox = Visible("ISO building blocks").Controls.Find("LstISOElements", True)(0)
        Assert.Equal({"Flow Arrow", "Spring"}, Elements.Items.Cast(Of String).ToArray())
        HyDrawCAD_SymbolEditor.HyDrawSymbolEditor.LoadSymbolEditor("VALVE_43", 3, "Hydraulic Symbols", 2)
        Dim Editor As Form = Visible("Edit symbol")
        Assert.Contains("VALVE_43", Editor.Controls.Find("LblSymbolInfo", True)(0).Text)
        Answer("20,30")
        Dim SpringID As ObjectId = HyDrawCAD_ISOBuidingBlocks.VESTCommands.InsertElement("Spring")
        Dim Spring As BlockReference = ModelSpace(Of BlockReference)(doc).Single()
        Assert.Equal(SpringID, Spring.ObjectId)
        Assert.Equal("Spring", Spring.Name)
        Assert.Equal(New Point3d(20, 30, 0), Spring.Position)
        HyDrawCAD_SymbolEditor.HyDrawSymbolEditor.PalleteHide()
        Assert.False(Editor.Visible)
        Assert.False(Elements.FindForm().Visible)
    End Sub

End Class
