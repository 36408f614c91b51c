' Updates a drawing's parts list table when properties of a HyDrawing system change, but only when
' the active document holds a parts list table. Presence is detected by selecting entities that
' carry extended data registered under the VESTHyDrawPartsList application name. Each model,
' design and accessory property is passed to UpdatePartListTable together with the owning symbol's
' shape id and a tag that says where the property came from. GetCompObject separately maps a
' drawing entity to a system object.
Imports VestaLib
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports RenneRo
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawSystem
Imports ZfPartsList
Imports HyDrawCAD_InsertSymbol
Imports Autodesk.AutoCAD.GraphicsInterface

Partial Public Class HyDrawObjectsManager
    Implements IExtensionApplication
    ''' <summary>
    ''' Only a selection with OK status and at least one entity gives True. Any other status or an
    ''' empty set falls through to False.
    ''' </summary>
    Public Shared Function IspartListTableAvailable() As Boolean
        Dim ADoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim filList(0) As TypedValue
        filList.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList"), 0)
        Dim filspList As New SelectionFilter(filList)
        Dim promptres As PromptSelectionResult
        promptres = ADoc.Editor.SelectAll(filspList)
        Dim oSS As SelectionSet = promptres.Value
        If promptres.Status = PromptStatus.OK Then
            If promptres.Value.Count > 0 Then
                IspartListTableAvailable = True
                Exit Function
            End If
        End If
        IspartListTableAvailable = False
    End Function
    ''' <summary>
    ''' Returns the item the active system already holds under this handle, and does not re-read it.
    ''' Otherwise a block reference becomes a Port or Component and a lightweight polyline becomes
    ''' an Envelope, and ReadData fills it from the symbol. Any other entity, or a polyline that is
    ''' not an envelope, returns Nothing.
    ''' </summary>
    Private Shared Function GetCompObject(ByVal symbolid As ObjectId, ByVal oSymbolProperty As SymbolProperty) As Object
        GetCompObject = ActiveHydrawSystem.GetItembyID(symbolid.Handle.Value.ToString)
        If GetCompObject Is Nothing Then
            If symbolid.ObjectClass.DxfName.ToUpper.Equals("INSERT") Then
                If oSymbolProperty.IsPortSymbol(symbolid) Then
                    GetCompObject = New Port
                Else
                    GetCompObject = New Component
                End If
            End If
            If symbolid.ObjectClass.DxfName.ToUpper.Equals("LWPOLYLINE") Then
                If oSymbolProperty.IsEnvelope(symbolid) Then
                    GetCompObject = New Envelope
                End If
            End If
            If Not GetCompObject Is Nothing Then
                oSymbolProperty.ReadData(symbolid, GetCompObject)
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns early when no parts list table exists. oHyDrawObject is late-bound, so its members
    ''' are resolved at run time.
    ''' </summary>
    Public Shared Sub UpdatePartListTableforActiveSystem(ByVal oHyDrawObject As Object, ByVal IsSystemAccessoriesUpdated As Boolean)
        If Not IspartListTableAvailable() Then Exit Sub
        Dim i As Integer
        Dim oComp As Component
        For i = 0 To oHyDrawObject.components.count - 1   'đọc thay đổi thuôc tính của các component vàport
            oComp = oHyDrawObject.Components.Item(i)
            ' Both the model and design data of a component go in under the same "COMP" tag.
            For Each oPro As PropertySpec In oComp.ModelData
                UpdatePartListTable(oComp.Symbol.ShapeID, oPro, "COMP")
            Next
            'cap nhat cho thien thi cua compoenet
            For Each oPro As PropertySpec In oComp.DesignData
                UpdatePartListTable(oComp.Symbol.ShapeID, oPro, "COMP")
            Next
            If oComp.Accessories.Count > 0 Then
                ' Accessory properties keep the owner's shape id but are tagged with the
                ' accessory's nameid.
                For i1 As Integer = 0 To oComp.Accessories.Count - 1
                    For Each oPro As PropertySpec In oComp.Accessories.Item(i1).ModelData
                        UpdatePartListTable(oComp.Symbol.ShapeID, oPro, oComp.Accessories.Item(i1).nameid)
                    Next
                Next

            End If

        Next
        For i = 0 To oHyDrawObject.Envelopes.Count - 1
            Dim oEnv As Envelope = oHyDrawObject.Envelopes.Item(i)
            ' Only ModelData is sent for envelopes. Design data is not.
            For Each oPro As PropertySpec In oEnv.ModelData
                UpdatePartListTable(oEnv.Symbol.ShapeID, oPro, "COMP")
            Next
            If oEnv.Accessories.Count > 0 Then
                For i1 As Integer = 0 To oEnv.Accessories.Count - 1
                    For Each oPro As PropertySpec In oEnv.Accessories.Item(i1).ModelData
                        UpdatePartListTable(oEnv.Symbol.ShapeID, oPro, oEnv.Accessories.Item(i1).nameid)
                    Next
                Next
            End If
        Next

        ' System accessories have no shape, so the id is Nothing. Their tag is the nameid prefixed
        ' with "SYS", so nameid "A1" becomes "SYSA1".
        If IsSystemAccessoriesUpdated Then
            For i = 0 To oHyDrawObject.Accessories.Count - 1   'đọc thay đổi thuôc tính của các component vàport
                For Each oPro As PropertySpec In oHyDrawObject.Accessories.Item(i).ModelData
                    UpdatePartListTable(Nothing, oPro, "SYS" & oHyDrawObject.Accessories.Item(i).nameid)
                Next
            Next
        End If

    End Sub
End Class
