Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol

''' <summary>
''' The price removal (001): its command HyDrawPurgePrice refused behind the licence check, and its
''' dialog, as the command opens it once the licence is granted, clearing the prices and Yes/No values.
''' </summary>
Public Class P001_HyDrawCADRemovePrice

    Private Shared Function Prop(ByVal Name As String, ByVal Value As String, Optional ByVal DataType As Integer = 1) As String
        ' DataType defaults to 1. Model data given DataType 4 is the Yes/No value, which the tests
        ' expect to be cleared alongside prices; DataType 2 (Weight) is kept.
        Return String.Format("<Property InternalName=""{0}"" DisplayName=""{0}"" Value=""{1}"" DataType=""{2}""/>", Name, Value, DataType)
    End Function

    ''' <summary>
    ''' A symbol as the insert command writes one, in the given block (model space or a sub-system's
    ''' definition): a price, a Yes/No value and a weight in its model data, one accessory with a price.
    ''' </summary>
    Private Shared Function AddSymbol(ByVal doc As Document, ByVal t As Transaction, ByVal Owner As BlockTableRecord, ByVal IsSubSystem As Boolean) As ObjectId
        Dim bt As BlockTable = t.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite)
        ' The name counts the block table records before this one is added, so every call gets a
        ' new definition name.
        Dim def As New BlockTableRecord() With {.Name = "SYM" & bt.Cast(Of ObjectId).Count()}
        bt.Add(def)
        t.AddNewlyCreatedDBObject(def, True)
        Dim br As New BlockReference(Point3d.Origin, def.ObjectId)
        Owner.AppendEntity(br)
        t.AddNewlyCreatedDBObject(br, True)
        Dim xml As String = "<Component><InternalProperties/><ModelData>" & Prop("Price", "120") & Prop("Leakfree", "Yes", 4) & Prop("Weight", "2.5", 2) &
            "</ModelData><DesignData/><Accessories><Accessory NameID=""A1"" ComponentType=""Filter"" ComponentCode=""F"" ItemID=""1"" Quantity=""1""><ModelData>" &
            Prop("Price", "5") & Prop("ModelCode", "F10") & "</ModelData></Accessory></Accessories></Component>"
        ' Model data and accessories go into the symbol's "VESTHyDraw" Xrecord, while component
        ' type and the IsSubSystem flag go into its XData under the same name.
        SymbolProperty.AddXRecordData(t, br, SymbolProperty.GetBufferFromString(xml, "VESTHyDraw"))
        SymbolProperty.AddXDataToEntity(doc, t, br, SymbolProperty.GetBufferFromString("<SymbolProperties>" & Prop("ComponentType", "Valve") &
            Prop("IsSubSystem", IsSubSystem.ToString()) & "</SymbolProperties>", "VESTHyDraw"), "VESTHyDraw")
        Return br.ObjectId
    End Function

    ''' <summary>A symbol in model space, a sub-system holding a child symbol, a system accessory with a price.</summary>
    Private Shared Function NewDrawingWithPrices(ByRef Child As ObjectId, ByRef SubSystem As ObjectId) As ObjectId
        ' The objects manager is loaded before the drawing is opened.
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
        Dim doc As Document = NewDrawing()
        Dim symbol As ObjectId
        Using t As Transaction = doc.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = t.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite)
            symbol = AddSymbol(doc, t, ms, False)
            SubSystem = AddSymbol(doc, t, ms, True)
            ' The child is put into the sub-system's block definition, not into model space, so it
            ' is reached only through the sub-system.
            Dim def As BlockTableRecord = t.GetObject(CType(t.GetObject(SubSystem, OpenMode.ForRead), BlockReference).BlockTableRecord, OpenMode.ForWrite)
            Child = AddSymbol(doc, t, def, False)
            t.Commit()
        End Using
        Dim svc As New SymbolProperty(doc)
        Dim sys As New HyDrawSystem.HyDSystem
        Dim acc As New HyDrawSystem.Accessory With {.NameID = "S1", .ComponentType = "Oil"}
        Dim md As New HyDrawSystem.ModelData
        md.AddProperty(New HyDrawSystem.PropertySpec("Price", "Price", "40"))
        acc.ModelData = md
        sys.Accessories.Add(acc)
        ' The system accessory, priced 40, is saved in the drawing, apart from any symbol.
        svc.SaveSystemAccessory(sys.Accessories)
        Return symbol
    End Function

    ''' <summary>Opens the dialog as HyDrawPurgePrice does past its checks; the timer ticks the box, clicks OK, reads the message and closes.</summary>
    Private Shared Function RemovePrices(ByVal IncludeChildItems As Boolean) As String
        Dim message As String = Nothing
        Dim tm As New Timer() With {.Interval = 100}
        ' The timer ticks on the message loop that the modal dialog runs, so the handler runs
        ' while ShowModalDialog is still waiting.
        AddHandler tm.Tick, Sub()
                                For Each f As Form In System.Windows.Forms.Application.OpenForms
                                    If f.Name = "FStatus" AndAlso f.Visible Then
                                        ' Stopped first so that no later tick acts on the same
                                        ' form again.
                                        tm.Stop()
                                        CType(f.Controls.Find("chkSubItems", True)(0), CheckBox).Checked = IncludeChildItems
                                        CType(f.Controls.Find("butOk", True)(0), Button).PerformClick()
                                        ' The label is read after OK and before Cancel closes the
                                        ' form, so it holds the result message.
                                        message = f.Controls.Find("Label1", True)(0).Text
                                        CType(f.Controls.Find("butCancel", True)(0), Button).PerformClick()
                                        Return
                                    End If
                                Next
                            End Sub
        tm.Start()
        ' The form type is looked up by name in the add-in's assembly and given a resource manager
        ' through its shared SetResourceManager before an instance is made.
        Dim form As Type = GetType(HyDrawCAD_RemovePrice.RemovePriceInfo).Assembly.GetType("HyDrawCAD_RemovePrice.FStatus")
        form.GetMethod("SetResourceManager").Invoke(Nothing, {New RenneRo.ResManager})
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(CType(Activator.CreateInstance(form), Form))
        Return message
    End Function

    Private Shared Function Values(ByVal SymbolID As ObjectId) As String()
        Dim svc As New SymbolProperty(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Dim ent As Entity = SymbolID.GetObject(OpenMode.ForRead)
        Dim md As HyDrawSystem.Properties = svc.ReadSymbolProperties(ent, "ModelData")
        ' The first accessory's model data; each symbol here has exactly one accessory.
        Dim acc As HyDrawSystem.Properties = svc.ReadAccessory(ent)(0).ModelData
        Return {md("Price").Value, md("Leakfree").Value, md("Weight").Value, acc("Price").Value, acc("ModelCode").Value}
    End Function

    <Fact>
    Public Sub PurgePriceIsRefusedWithoutALicence()
        Dim child, subSystem As ObjectId
        Dim symbol As ObjectId = NewDrawingWithPrices(child, subSystem)
        ' The command is loaded and run with no licence granted, so all five values must be
        ' unchanged.
        Host.Load(GetType(HyDrawCAD_RemovePrice.RemovePriceInfo).Assembly.Location)
        Run("HyDrawPurgePrice")
        Assert.Equal({"120", "Yes", "2.5", "5", "F10"}, Values(symbol))
    End Sub

    <Fact>
    Public Sub OkClearsPricesAndYesNoValuesOfSymbolsChildrenAndSystemAccessories()
        Dim child, subSystem As ObjectId
        Dim symbol As ObjectId = NewDrawingWithPrices(child, subSystem)
        Assert.Equal("Price data removed successfully", RemovePrices(True))
        ' Price and Leakfree are emptied in the model data, and Price in the accessory; Weight and
        ' ModelCode keep their values.
        Assert.Equal({"", "", "2.5", "", "F10"}, Values(symbol))
        Assert.Equal({"", "", "2.5", "", "F10"}, Values(child))
        Dim sys As New HyDrawSystem.HyDSystem
        Call New SymbolProperty(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument).ReadSystemAccessory(sys)
        ' The system accessory's price of 40 is cleared as well.
        Assert.Equal("", CType(sys.Accessories(0).ModelData, HyDrawSystem.Properties)("Price").Value)
    End Sub

    <Fact>
    Public Sub ChildItemsKeepTheirPricesUnlessIncluded()
        Dim child, subSystem As ObjectId
        NewDrawingWithPrices(child, subSystem)
        RemovePrices(False)
        ' With the box unticked, the sub-system's own values are still cleared; only the symbol
        ' inside its definition keeps them.
        Assert.Equal({"", "", "2.5", "", "F10"}, Values(subSystem))
        Assert.Equal({"120", "Yes", "2.5", "5", "F10"}, Values(child))
    End Sub

End Class
