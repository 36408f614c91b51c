' Converts plain blocks into HyDraw symbols. ConvertToHydraw gets the blocks and a component type
' name from the user, then hands them to ConvertSymbols. ConvertSymbols first asks the library for
' the type's ID, group and code. In one transaction it then writes two XML strings onto each
' block: the component XML as an XRecord and the symbol properties as XData. After the commit, the
' converted IDs are passed to the objects manager so that the active system takes them in.
' PropertyElement builds every property node in the same five-attribute form.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD_InsertSymbol

Namespace Global.HyDrawCAD_ConvertToHydraw

    ''' <summary>
    ''' Convert to HyDraw: the plain AutoCAD blocks of the selection become HyDraw symbols of a
    ''' component type of the library, marked as the insert marks a library symbol (the component XML
    ''' in its XRecord, the symbol's properties in its XData), and join the drawing's system.
    ''' </summary>
    Public Class ClsConvertToHydraw

        Private oResManager As New RenneRo.ResManager

        Public Sub ConvertToHydraw()
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            If Not CheckLicense(acDoc) Then Exit Sub
            ' The pickfirst set is used when there is one; the selection prompt appears only when
            ' SelectImplied returns no OK status.
            Dim oSelection As PromptSelectionResult = acDoc.Editor.SelectImplied()
            If oSelection.Status <> PromptStatus.OK Then
                Dim oSelOptions As New PromptSelectionOptions
                oSelOptions.MessageForAdding = oResManager.GetString("SelectSymbols")
                oSelection = acDoc.Editor.GetSelection(oSelOptions)
                If oSelection.Status <> PromptStatus.OK Then Exit Sub
            End If
            Dim oOptions As New PromptStringOptions(vbLf & oResManager.GetString("ConvertToHydrawSymbol") & " - " & oResManager.GetString("ComponentType"))
            oOptions.AllowSpaces = True
            Dim oResult As PromptResult = acDoc.Editor.GetString(oOptions)
            ' Cancelling, or entering a blank or all-space type name, ends the command before
            ' anything is read or written.
            If oResult.Status <> PromptStatus.OK OrElse oResult.StringResult.Trim = "" Then Exit Sub
            ConvertSymbols(acDoc, New ObjectIdCollection(oSelection.Value.GetObjectIds()), oResult.StringResult.Trim)
        End Sub

        ''' <summary>
        ''' Marks each block reference of the selection that is no HyDraw symbol yet as a symbol of the
        ''' component type, when the library knows the type. Returns the symbols made.
        ''' </summary>
        Public Function ConvertSymbols(ByVal acDoc As Document, ByVal EntityIDs As ObjectIdCollection, ByVal ComponentType As String) As ObjectIdCollection
            Dim Converted As New ObjectIdCollection
            Dim oCompData As New HyDrawCAD_DataInterface.ComponentData
            ' The check below treats an ID of zero or less as a type the library does not know.
            ' The group and code then fall back to empty strings, so the XML never gets a null
            ' value.
            Dim ComponentTypeID As Integer = oCompData.GetCompTypeIDFromCompType(ComponentType, 0)
            Dim ComponentGroup As String = If(oCompData.GetComponentTypeGroupInternalName(ComponentType), "")
            Dim ComponentCode As String = If(ComponentTypeID > 0, CStr(oCompData.GetComponentCode(ComponentTypeID)), "")
            ' The library data object is released once the three values are read, before any
            ' drawing object is opened.
            oCompData.Dispose()
            ' With an unknown type, only the message is written and an empty collection comes
            ' back, so the caller sees zero symbols made.
            If ComponentTypeID <= 0 Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("FollowingComponentTypeDoesNotExistInTheHyDrawLibrary") & ": " & ComponentType)
                Return Converted
            End If
            Dim oSymbolProperty As New SymbolProperty(acDoc)
            Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
            acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("ConvertingToHydrawSymbol"))
            Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                For Each EntityID As ObjectId In EntityIDs
                    Dim oBlock As BlockReference = TryCast(acTrans.GetObject(EntityID, OpenMode.ForWrite), BlockReference)
                    ' Entities that are not block references are skipped, and so are blocks that
                    ' already count as valid symbols. Neither is added to the result.
                    If oBlock Is Nothing OrElse oSymbolProperty.IsValidSymbol(oBlock) Then Continue For
                    ' The component carries only the three type values; ModelData and DesignData
                    ' stay empty elements.
                    Dim oComponent As New XElement("Component",
                        New XElement("InternalProperties", PropertyElement("ComponentType", "Component Type", ComponentType),
                                     PropertyElement("ComponentGroup", "Component Group", ComponentGroup),
                                     PropertyElement("ComponentCode", "Component Code", ComponentCode)),
                        New XElement("ModelData"), New XElement("DesignData"))
                    ' The symbol's name is the block's own name, and its symbol type comes from
                    ' the drawing's Application setting.
                    Dim oSymbolProperties As New XElement("SymbolProperties", PropertyElement("ComponentType", "Component Type", ComponentType),
                                     PropertyElement("ComponentTypeGroup", "Component Group", ComponentGroup),
                                     PropertyElement("IsSubSystem", "IsSubSystem", "False"),
                                     PropertyElement("SymbolType", "Symbol Type", oSettings.Application),
                                     PropertyElement("SymbolName", "Symbol Name", oBlock.Name))
                    ' Both strings are written unformatted and buffered under the "VESTHyDraw"
                    ' application name. The XData is registered under that same name.
                    SymbolProperty.AddXRecordData(acTrans, oBlock, SymbolProperty.GetBufferFromString(oComponent.ToString(SaveOptions.DisableFormatting), "VESTHyDraw"))
                    SymbolProperty.AddXDataToEntity(acDoc, acTrans, oBlock, SymbolProperty.GetBufferFromString(oSymbolProperties.ToString(SaveOptions.DisableFormatting), "VESTHyDraw"), "VESTHyDraw")
                    Converted.Add(EntityID)
                Next
                acTrans.Commit()
            End Using
            ' The system update runs only after the commit, so it sees the new data, and it is
            ' skipped when nothing was converted.
            If Converted.Count > 0 Then HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(Converted, False)
            ' The count finishes the line begun by the "converting" message written before the
            ' loop.
            acDoc.Editor.WriteMessage(" " & Converted.Count & vbLf)
            Return Converted
        End Function

        ''' <summary>
        ''' A null value becomes an empty Value attribute. SortKey and DataType are always written
        ''' empty.
        ''' </summary>
        Private Function PropertyElement(ByVal InternalName As String, ByVal DisplayName As String, ByVal Value As String) As XElement
            Return New XElement("Property", New XAttribute("InternalName", InternalName), New XAttribute("DisplayName", DisplayName),
                                New XAttribute("Value", If(Value, "")), New XAttribute("SortKey", ""), New XAttribute("DataType", ""))
        End Function

    End Class

End Namespace
