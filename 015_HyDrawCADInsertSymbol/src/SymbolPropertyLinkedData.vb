Imports System.Runtime.CompilerServices
Imports HyDrawCAD_DataInterface

''' <summary>
''' The data that the library links to a model (its documents and geometries), as the insert stores
''' it with a symbol. SymbolProperty lives below the data interface, so these members of it are
''' extensions here, beside their caller.
''' </summary>
Public Module SymbolPropertyLinkedData

    <Extension()>
    Public Function GetDataLinkedToModel(ByVal oSymbolProp As SymbolProperty, ByVal ModelCode As String) As HyDrawSystem.LinkedData
        Dim oLinkedData As New HyDrawSystem.LinkedData
        Dim oCompData As New ComponentData
        Dim oGeomData As New GeometryData
        Dim ModelCodeID As Integer = oCompData.getModelCodeIDbyModelCode(ModelCode)
        oLinkedData.LinkedDocuments = LinkedDocumentsOf(oCompData.GetLinkDocs(ModelCodeID))
        oLinkedData.LinkedGeometries = LinkedDocumentsOf(oGeomData.GetLinkDataByModelCodeID(ModelCodeID))
        oCompData.Dispose()
        oGeomData.Dispose()
        Return oLinkedData
    End Function

    ''' <summary>
    ''' Keeps the documents and geometries that the library links to the model with the symbol.
    ''' </summary>
    <Extension()>
    Public Sub SavelinkedData(ByVal oSymbolProp As SymbolProperty, ByVal oEntity As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal ModelCode As String)
        oSymbolProp.SavelinkedData(oEntity, GetDataLinkedToModel(oSymbolProp, ModelCode))
    End Sub

    ''' <summary>
    ''' The linked data as the symbol's component XML holds it.
    ''' </summary>
    <Extension()>
    Public Function GetLinkedDataInfoasXMLtrings(ByVal oSymbolProp As SymbolProperty, ByVal ModelCode As String) As String
        Dim oLinkedData As HyDrawSystem.LinkedData = GetDataLinkedToModel(oSymbolProp, ModelCode)
        Return New XElement("LinkedData", New XElement("LinkedDocuments", DocumentElements(oLinkedData.LinkedDocuments)),
                            New XElement("LinkedGeometries", DocumentElements(oLinkedData.LinkedGeometries))).ToString(SaveOptions.DisableFormatting)
    End Function

    ''' <summary>
    ''' Columns 1 to 4 of a row: file name, description, the file's name in its folder, the folder.
    ''' </summary>
    Private Function LinkedDocumentsOf(ByVal dtLinks As DataTable) As HyDrawSystem.LinkedDocuments
        Dim oDocs As New HyDrawSystem.LinkedDocuments
        If dtLinks Is Nothing Then Return oDocs
        For Each oRow As DataRow In dtLinks.Rows
            Dim oDoc As New HyDrawSystem.LinkedDocument
            oDoc.FileName = CStr(oRow(1))
            oDoc.Description = CStr(oRow(2))
            oDoc.FolderPath = CStr(oRow(4)) & "\" & CStr(oRow(3))
            oDocs.Add(oDoc)
        Next
        Return oDocs
    End Function

    Private Function DocumentElements(ByVal oDocs As HyDrawSystem.LinkedDocuments) As IEnumerable(Of XElement)
        Return oDocs.Cast(Of HyDrawSystem.LinkedDocument).Select(Function(d) New XElement("LinkedDocument", New XAttribute("FolderPath", If(d.FolderPath, "")),
                                                                                       New XAttribute("FileName", If(d.FileName, "")), New XAttribute("Description", If(d.Description, ""))))
    End Function

End Module
