' Serializes an inserted symbol's properties to XML and attaches them to the drawing entity.
' AddProperties drives the work. It calls GenerateXMLString for the full component document, UTF-8
' encodes it into binary chunks for an XRecord, and stores the smaller GetxmlForXData summary as
' XData under the "VESTHyDraw" application name. All of this happens inside one transaction that
' is committed only if every step succeeds. GenerateXMLString also fills the ByRef property
' collections and rebuilds the class-level displayPropCol. It may overwrite ModelCode while
' expanding linked accessories. ReplaceSpecialCharatersInXmlString escapes values that are placed
' inside the double-quoted attributes.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Partial Public Class CInsertSymbol

    ''' <summary>
    ''' Returns True only after the commit. On any exception the transaction is aborted, strMsg
    ''' receives the exception message and the result stays False. CompProps and DesignProps are
    ''' passed on ByRef, so the caller gets the collections that GenerateXMLString loaded.
    ''' </summary>
    Private Function AddProperties(ByRef strMsg As String, _
                                   ByVal oEntity As Entity, _
                                   ByRef CompProps As HyDrawSystem.Properties, _
                                   ByRef DesignProps As HyDrawSystem.Properties, _
                                   ByVal oSymbProp As SymbolProperty, _
                                   ByVal ApplicationId As Integer) _
                                   As Boolean
        Dim oTransaction As Transaction
        ' The XML is built before the transaction starts. Database reads inside GenerateXMLString
        ' therefore do not run in this transaction.
        Dim strXML As String = GenerateXMLString(oEntity, oSymbProp, CompProps, DesignProps, ApplicationId)
        oTransaction = oTransactionManager.StartTransaction()
        Dim iDxfCodes(0) As Short
        Dim oDxfValues(0) As Object
        Dim oResBuf As ResultBuffer
        Dim iCount As Integer = 0

        Try
            oResBuf = New ResultBuffer()
            Dim iPos As Integer
            Dim oEncoding As System.Text.UTF8Encoding
            Dim bytes() As Byte
            Dim chunk() As Byte
            Dim oXDataBuf As ResultBuffer
            Dim i As Integer
            Dim iRemain As Integer

            ' GenerateXMLString returns String.Empty when it fails internally. In that case the
            ' function leaves with False, and the Finally block disposes the transaction without
            ' committing, so nothing is written.
            If strXML Is String.Empty Then
                Exit Function
            End If

            ' The registered application name goes first in the buffer, ahead of the binary chunks
            ' that follow.
            oResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"))

            oEncoding = New System.Text.UTF8Encoding()
            ' Full chunks are exactly 127 bytes, copied into one reused array.
            ReDim chunk(126)
            iPos = 0
            bytes = oEncoding.GetBytes(strXML)

            ' The loop bound is CInt of (Length - 1) / 127, and CInt rounds. The loop may
            ' therefore run one pass more than there are chunks, and that pass matches neither
            ' branch. For 300 bytes it runs three passes and emits chunks of 127, 127 and 46
            ' bytes. For 200 bytes it also runs three passes, and the third adds nothing.
            For i = 0 To CInt((bytes.Length - 1) / 127)
                ' The comparison is strict. A tail of exactly 127 bytes goes through the ElseIf
                ' branch, which sizes the array to the remainder.
                If iPos < bytes.Length - 127 Then
                    Array.Copy(bytes, iPos, chunk, 0, 127)
                    oResBuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, chunk))
                    iPos = iPos + 127
                ElseIf iPos < bytes.Length Then
                    iRemain = bytes.Length - iPos
                    ' The array is resized to the leftover length so the last chunk carries no
                    ' padding bytes.
                    ReDim chunk(iRemain - 1)
                    Array.Copy(bytes, iPos, chunk, 0, iRemain)
                    oResBuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, chunk))
                    ' Advancing by 127 here pushes iPos past the end, so any remaining passes fall
                    ' through both branches.
                    iPos = iPos + 127
                End If
            Next

            ' Write access to the entity is needed before the XRecord and XData are attached
            ' below.
            oEntity.UpgradeOpen()
            SymbolProperty.AddXRecordData(oTransaction, oEntity, oResBuf)

            ' The short summary from GetxmlForXData goes to XData under the same application name.
            ' The full chunked XML goes to the XRecord.
            oXDataBuf = SymbolProperty.GetBufferFromString(CStr(GetxmlForXData()), "VESTHyDraw")
            SymbolProperty.AddXDataToEntity(MInsertSymbol.oDocument, oTransaction, oEntity, oXDataBuf, "VESTHyDraw")

            oTransaction.Commit()
            AddProperties = True
        Catch ex As System.Exception
            oTransaction.Abort()
            strMsg = ex.Message
        Finally
            oTransaction.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Builds the compact XML for XData with five Property elements: component type, component
    ''' group, IsSubSystem, symbol type and symbol name. SortKey and DataType are written empty. The
    ''' group here uses the InternalName "ComponentTypeGroup", while GenerateXMLString writes
    ''' "ComponentGroup", so code reading either document must use the matching key.
    ''' </summary>
    Private Function GetxmlForXData() As Object
        Dim strXML As String
        strXML = "<SymbolProperties>"

        strXML = strXML & "<Property"

        strXML = strXML & " InternalName = """ & "ComponentType" & """"
        strXML = strXML & " DisplayName = """ & "Component Type" & """"
        strXML = strXML & " Value = """ & ReplaceSpecialCharatersInXmlString(ComponentType) & """"
        strXML = strXML & " SortKey = """ & String.Empty & """"
        strXML = strXML & " DataType = """ & String.Empty & """"

        strXML = strXML & "></Property>"

        Dim strCompTypeGroup As String = oCompData.GetComponentTypeGroupInternalName(ComponentType)
        strXML = strXML & "<Property"

        strXML = strXML & " InternalName = """ & "ComponentTypeGroup" & """"
        strXML = strXML & " DisplayName = """ & "Component Group" & """"
        strXML = strXML & " Value = """ & ReplaceSpecialCharatersInXmlString(strCompTypeGroup) & """"
        strXML = strXML & " SortKey = """ & String.Empty & """"
        strXML = strXML & " DataType = """ & String.Empty & """"

        strXML = strXML & "></Property>"


        strXML = strXML & "<Property"

        strXML = strXML & " InternalName = """ & "IsSubSystem" & """"
        strXML = strXML & " DisplayName = """ & "IsSubSystem" & """"
        ' IsSubSystem and SymbolType are concatenated as they stand, without escaping.
        strXML = strXML & " Value = """ & IsSubSystem & """"
        strXML = strXML & " SortKey = """ & String.Empty & """"
        strXML = strXML & " DataType = """ & String.Empty & """"

        strXML = strXML & "></Property>"


        strXML = strXML & "<Property"

        strXML = strXML & " InternalName = """ & "SymbolType" & """"
        strXML = strXML & " DisplayName = """ & "Symbol Type" & """"
        strXML = strXML & " Value = """ & SymbolType & """"
        strXML = strXML & " SortKey = """ & String.Empty & """"
        strXML = strXML & " DataType = """ & String.Empty & """"

        strXML = strXML & "></Property>"

        strXML = strXML & "<Property"

        strXML = strXML & " InternalName = """ & "SymbolName" & """"
        strXML = strXML & " DisplayName = """ & "Symbol Name" & """"
        ' Only the text before the first dot is kept, so "Valve.dwg" gives "Valve". Unlike
        ' GenerateXMLString, this method has no Nothing check on DrawingName, so DrawingName must
        ' be set before AddProperties runs.
        strXML = strXML & " Value = """ & ReplaceSpecialCharatersInXmlString(DrawingName.Split(".")(0)) & """"
        strXML = strXML & " SortKey = """ & String.Empty & """"
        strXML = strXML & " DataType = """ & String.Empty & """"

        strXML = strXML & "></Property>"


        strXML = strXML & "</SymbolProperties>"


        Return strXML
    End Function

    ''' <summary>
    ''' Generates component properties and accessories properties data in string
    ''' </summary>
    ''' <param name="oEntity">Block definition of Symbol</param>
    ''' <param name="oSymbolProp">Object of class Symbol Property </param>
    ''' <remarks>This method is called to generate properties data in string from a ComponentData</remarks>
    Private Function GenerateXMLString(oEntity As Entity, oSymbolProp As SymbolProperty, ByRef oCompProp As HyDrawSystem.Properties, ByRef DesignProps As HyDrawSystem.Properties, ByVal ApplicationId As Integer) As String
        ' The document is a Component element holding, in order, InternalProperties, ModelData and
        ' DesignData. For non-port, non-envelope symbols, the linked-data and accessory XML
        ' follow. Any exception in the outer Try turns the whole result into String.Empty.
        Dim iCompTypeID As Integer
        Dim strAltUnitInternalName As String
        Dim oPropSpec As HyDrawSystem.PropertySpec
        Dim oDisplayPropSpec As HyDrawSystem.DisplayPropertySpec
        Dim oSettings As HyDrawCAD2021_Utility.Settings
        Dim oUnits As HyDrawCAD2021_Utility.HyDrawUnits
        Dim strModelCode As String
        Dim strPmUnitInternalName As String
        Dim eDrawingUnit As HyDrawSystem.Utilities.EnumUnitType
        Dim strCompCode As String
        Dim strCompTypeGroup As String
        Dim strXML As String
        Dim iPropIndex As Integer
        Dim iDesignIndex As Integer
        Dim oAccessories As HyDrawSystem.Accessories
        Dim dtLinkedAccessories As System.Data.DataTable
        Dim oModelData As HyDrawSystem.ModelData
        Dim iAccessoryCount As Integer
        Dim iQuantity As Integer
        Dim oAccPropSpec As HyDrawSystem.PropertySpec
        Dim iRow As Integer
        Dim dtModelData As System.Data.DataTable
        Dim iQty As Integer
        Dim oAccessory As HyDrawSystem.Accessory
        Dim eUnit As HyDrawSystem.Utilities.EnumUnitType
        Dim iCol As Integer
        Dim frmLinkedAccessories As HyDrawCAD_DataInterface.FLinkedAccessories

        Try
            ' displayPropCol is replaced on every call. It ends up holding only the displayable
            ' properties from this call's model and design collections.
            displayPropCol = New HyDrawSystem.DisplayProperties()
            oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(MInsertSymbol.oDocument)
            eDrawingUnit = oSettings.DrawingUnit

            ' The comparison is case-insensitive, so "Port", "PORT" and "port" all take the port
            ' branch. That branch reads its properties from oPortData instead of oCompData.
            If ComponentType.ToUpper() <> "PORT" Then
                ' A non-empty PartNumber takes priority. ModelCode is used only when there is no
                ' part number.
                If PartNumber IsNot Nothing AndAlso PartNumber <> "" Then
                    oCompProp = oCompData.GetPropertiesInsertSymbolByPartNumber(ComponentType, CStr(ApplicationId), eDrawingUnit, PartNumber)
                Else
                    oCompProp = oCompData.GetPropertiesInsertSymbol(ComponentType, ApplicationId, eDrawingUnit, ModelCode)
                End If
                DesignProps = oCompData.GetComponentDesignPropertiesInsertSymbol(ComponentType, ApplicationId, eDrawingUnit)
            Else
                oCompProp = oPortData.GetPortPropertiesInsertSymbol(oSettings.DrawingUnit)
                DesignProps = oPortData.GetPortDesignPropertiesInsertSymbol(oSettings.DrawingUnit)
            End If

            strModelCode = String.Empty
            ' strModelCode stays empty when the collection is empty or has no "ModelCode" entry.
            ' An empty value then drives the linked-data and accessory lookups further down.
            Try
                If oCompProp.PropertyCount > 0 Then
                    strModelCode = oCompProp("ModelCode").Value
                End If
            Catch ex As System.Exception
                strModelCode = String.Empty
            End Try

            strXML = "<Component>"
            strXML = strXML & "<InternalProperties>"

            ' Each Property element is written as attributes: InternalName, DisplayName, Value,
            ' SortKey and DataType. Fixed internal properties leave SortKey and DataType empty.
            strXML = strXML & "<Property"
            strXML = strXML & " InternalName = """ & "ComponentType" & """"
            strXML = strXML & " DisplayName = """ & "Component Type" & """"
            strXML = strXML & " Value = """ & ReplaceSpecialCharatersInXmlString(ComponentType) & """"
            strXML = strXML & " SortKey = """ & String.Empty & """"
            strXML = strXML & " DataType = """ & String.Empty & """"
            strXML = strXML & "></Property>"

            strCompTypeGroup = oCompData.GetComponentTypeGroupInternalName(ComponentType)
            strXML = strXML & "<Property"
            strXML = strXML & " InternalName = """ & "ComponentGroup" & """"
            strXML = strXML & " DisplayName = """ & "Component Group" & """"
            strXML = strXML & " Value = """ & ReplaceSpecialCharatersInXmlString(strCompTypeGroup) & """"
            strXML = strXML & " SortKey = """ & String.Empty & """"
            strXML = strXML & " DataType = """ & String.Empty & """"
            strXML = strXML & "></Property>"

            strCompCode = CStr(oCompData.GetComponentCodeFromComponentType(ComponentType))
            strXML = strXML & "<Property"
            strXML = strXML & " InternalName = """ & "ComponentCode" & """"
            strXML = strXML & " DisplayName = """ & "Component Code" & """"
            strXML = strXML & " Value = """ & ReplaceSpecialCharatersInXmlString(strCompCode) & """"
            strXML = strXML & " SortKey = """ & String.Empty & """"
            strXML = strXML & " DataType = """ & String.Empty & """"
            strXML = strXML & "></Property>"

            strXML = strXML & "<Property"
            strXML = strXML & " InternalName = """ & "IsSubSystem" & """"
            strXML = strXML & " DisplayName = """ & "IsSubSystem" & """"
            strXML = strXML & " Value = """ & IsSubSystem & """"
            strXML = strXML & " SortKey = """ & String.Empty & """"
            strXML = strXML & " DataType = """ & String.Empty & """"
            strXML = strXML & "></Property>"

            strXML = strXML & "<Property"
            strXML = strXML & " InternalName = """ & "SymbolType" & """"
            strXML = strXML & " DisplayName = """ & "Symbol Type" & """"
            strXML = strXML & " Value = """ & SymbolType & """"
            strXML = strXML & " SortKey = """ & String.Empty & """"
            strXML = strXML & " DataType = """ & String.Empty & """"
            strXML = strXML & "></Property>"

            ' SymbolName and LibraryName are written only when the source value is not Nothing.
            If Not IsNothing(DrawingName) Then
                strXML = strXML & "<Property"
                strXML = strXML & " InternalName = """ & "SymbolName" & """"
                strXML = strXML & " DisplayName = """ & "Symbol Name" & """"
                strXML = strXML & " Value = """ & ReplaceSpecialCharatersInXmlString(DrawingName.Split("."c)(0)) & """"
                strXML = strXML & " SortKey = """ & String.Empty & """"
                strXML = strXML & " DataType = """ & String.Empty & """"
                strXML = strXML & "></Property>"
            End If

            If Not IsNothing(DataLibrary) Then
                strXML = strXML & "<Property"
                strXML = strXML & " InternalName = """ & "LibraryName" & """"
                strXML = strXML & " DisplayName = """ & "Library Name" & """"
                strXML = strXML & " Value = """ & DataLibrary & """"
                strXML = strXML & " SortKey = """ & String.Empty & """"
                strXML = strXML & " DataType = """ & String.Empty & """"
                strXML = strXML & "></Property>"
            End If

            ' AddinSourceID and AppVersion are written as fixed literal values.
            strXML = strXML & "<Property"
            strXML = strXML & " InternalName = """ & "AddinSourceID" & """"
            strXML = strXML & " DisplayName = """ & "AddinSourceID" & """"
            strXML = strXML & " Value = """ & "21" & """"
            strXML = strXML & " SortKey = """ & String.Empty & """"
            strXML = strXML & " DataType = """ & String.Empty & """"
            strXML = strXML & "></Property>"

            strXML = strXML & "<Property"
            strXML = strXML & " InternalName = """ & "AppVersion" & """"
            strXML = strXML & " DisplayName = """ & "Application Version" & """"
            strXML = strXML & " Value = """ & "2021" & """"
            strXML = strXML & " SortKey = """ & String.Empty & """"
            strXML = strXML & " DataType = """ & String.Empty & """"
            strXML = strXML & "></Property>"

            ' Only non-port components get AssemblyID and the two parts-list flags. AssemblyID
            ' starts empty, its display name comes from the resource manager, and both flags
            ' default to "True".
            If Not ComponentType.ToUpperInvariant() = "PORT" Then
                strXML = strXML & "<Property"
                strXML = strXML & " InternalName = """ & "AssemblyID" & """"
                strXML = strXML & " DisplayName = """ & oResManager.GetString("AssemblyID") & """"
                strXML = strXML & " Value = """ & String.Empty & """"
                strXML = strXML & " SortKey = """ & String.Empty & """"
                strXML = strXML & " DataType = """ & String.Empty & """"
                strXML = strXML & "></Property>"

                strXML = strXML & "<Property"
                strXML = strXML & " InternalName = """ & "IncludedinPartsList" & """"
                strXML = strXML & " DisplayName = """ & "IncludedinPartsList" & """"
                strXML = strXML & " Value = """ & "True" & """"
                strXML = strXML & " SortKey = """ & String.Empty & """"
                strXML = strXML & " DataType = """ & String.Empty & """"
                strXML = strXML & "></Property>"

                strXML = strXML & "<Property"
                strXML = strXML & " InternalName = """ & "IncludedAccessoriesinPartsList" & """"
                strXML = strXML & " DisplayName = """ & "IncludedAccessoriesinPartsList" & """"
                strXML = strXML & " Value = """ & "True" & """"
                strXML = strXML & " SortKey = """ & String.Empty & """"
                strXML = strXML & " DataType = """ & String.Empty & """"
                strXML = strXML & "></Property>"
            End If

            strXML = strXML & "</InternalProperties>"

            ' Both unit name variables are reused across every property. Each PrimaryUnit or
            ' AlternateUnit call sets the value that the next attribute writes.
            strPmUnitInternalName = String.Empty
            strAltUnitInternalName = String.Empty
            oUnits = New HyDrawCAD2021_Utility.HyDrawUnits(MInsertSymbol.oDocument, False)

            strXML = strXML & "<ModelData>"
            ' The check is on oCompData, but the loop walks oCompProp. oCompProp must therefore be
            ' non-Nothing by this point.
            If oCompData IsNot Nothing Then
                For iPropIndex = 0 To oCompProp.PropertyCount - 1
                    oPropSpec = oCompProp(iPropIndex)
                    strXML = strXML & "<Property"
                    strXML = strXML & " InternalName = """ & oPropSpec.InternalName & """"
                    strXML = strXML & " DisplayName = """ & ReplaceSpecialCharatersInXmlString(oPropSpec.Name) & """"
                    ' When Description is blank or whitespace, the component type is stored in its
                    ' place. The operator is And, not AndAlso, so Value.Trim is evaluated for
                    ' every property and Value must not be Nothing.
                    If oPropSpec.Value.Trim() = String.Empty And oPropSpec.InternalName = "Description" Then
                        strXML = strXML & " Value = """ & ReplaceSpecialCharatersInXmlString(ComponentType) & """"
                    Else
                        strXML = strXML & " Value = """ & ReplaceSpecialCharatersInXmlString(oPropSpec.Value) & """"
                    End If
                    strXML = strXML & " SortKey = """ & oPropSpec.SortKey & """"
                    strXML = strXML & " DataType = """ & CInt(oPropSpec.Datatype) & """"
                    strXML = strXML & " UnitCategory = """ & oPropSpec.UnitCategory & """"
                    ' strPmUnitInternalName is emitted on the next line with whatever value it
                    ' holds after this call. The call must therefore stay ahead of that attribute.
                    ' The same holds for the alternate unit pair.
                    strXML = strXML & " PrimaryUnit = """ & MInsertSymbol.GetUnitForInsertSymbol(oPropSpec.UnitCategory, strPmUnitInternalName, True, oSettings, oUnits) & """"
                    strXML = strXML & " PmUnitInternalName = """ & strPmUnitInternalName & """"
                    strXML = strXML & " AlternateUnit = """ & MInsertSymbol.GetUnitForInsertSymbol(oPropSpec.UnitCategory, strAltUnitInternalName, False, oSettings, oUnits) & """"
                    strXML = strXML & " AltUnitInternalName = """ & strAltUnitInternalName & """"
                    strXML = strXML & " DisplayInDrawing = """ & oPropSpec.Displayable & """"
                    strXML = strXML & "></Property>"

                    ' Displayable properties are also collected into displayPropCol, together with
                    ' their Visible flag, for later use outside this method.
                    If oPropSpec.Displayable Then
                        oDisplayPropSpec = New HyDrawSystem.DisplayPropertySpec(oPropSpec.InternalName, oPropSpec.Name, oPropSpec.Visible)
                        displayPropCol.Add(oDisplayPropSpec)
                    End If
                    oPropSpec = Nothing
                Next
            End If
            strXML = strXML & "</ModelData>"

            ' The design properties are written with the same attribute layout as ModelData. The
            ' only difference is that no Description substitution is made.
            strXML = strXML & "<DesignData>"
            If DesignProps IsNot Nothing Then
                For iDesignIndex = 0 To DesignProps.PropertyCount - 1
                    oPropSpec = DesignProps(iDesignIndex)
                    strXML = strXML & "<Property"
                    strXML = strXML & " InternalName = """ & oPropSpec.InternalName & """"
                    strXML = strXML & " DisplayName = """ & ReplaceSpecialCharatersInXmlString(oPropSpec.Name) & """"
                    strXML = strXML & " Value = """ & ReplaceSpecialCharatersInXmlString(oPropSpec.Value) & """"
                    strXML = strXML & " SortKey = """ & oPropSpec.SortKey & """"
                    strXML = strXML & " DataType = """ & CInt(oPropSpec.Datatype) & """"
                    strXML = strXML & " UnitCategory = """ & oPropSpec.UnitCategory & """"
                    strXML = strXML & " PrimaryUnit = """ & MInsertSymbol.GetUnitForInsertSymbol(oPropSpec.UnitCategory, strPmUnitInternalName, True, oSettings, oUnits) & """"
                    strXML = strXML & " PmUnitInternalName = """ & strPmUnitInternalName & """"
                    strXML = strXML & " AlternateUnit = """ & MInsertSymbol.GetUnitForInsertSymbol(oPropSpec.UnitCategory, strAltUnitInternalName, False, oSettings, oUnits) & """"
                    strXML = strXML & " AltUnitInternalName = """ & strAltUnitInternalName & """"
                    strXML = strXML & " DisplayInDrawing = """ & oPropSpec.Displayable & """"
                    strXML = strXML & "></Property>"

                    If oPropSpec.Displayable Then
                        oDisplayPropSpec = New HyDrawSystem.DisplayPropertySpec(oPropSpec.InternalName, oPropSpec.Name, oPropSpec.Visible)
                        displayPropCol.Add(oDisplayPropSpec)
                    End If
                    oPropSpec = Nothing
                Next
            End If
            strXML = strXML & "</DesignData>"

            ' Ports and envelope entities get no linked data and no accessories. This comparison
            ' uses the culture from the resource manager, while the earlier checks use the current
            ' or invariant culture.
            If Not ComponentType.ToUpper(oResManager.GetEnCurrentCulture()) = "PORT" And Not oSymbolProp.IsEnvelope(oEntity) Then
                strXML = strXML & oSymbolProp.GetLinkedDataInfoasXMLtrings(strModelCode)

                oAccessories = New HyDrawSystem.Accessories()
                ' The linked accessories are looked up through the ID of the main component's
                ' model code. Each table row supplies the model code in column 0, the component
                ' type ID in column 4 and the quantity in column 5.
                dtLinkedAccessories = oCompData.GetLinkAccessoryData(oCompData.getModelCodeIDbyModelCode(strModelCode))
                iAccessoryCount = 0

                For iRow = 0 To dtLinkedAccessories.Rows.Count - 1
                    iQuantity = CInt(dtLinkedAccessories.Rows(iRow)(5))
                    ' This assigns the class-level ModelCode. After the loop, ModelCode holds the
                    ' last accessory row's model code, not the inserted component's.
                    ModelCode = CStr(dtLinkedAccessories.Rows(iRow)(0))
                    iCompTypeID = CInt(dtLinkedAccessories.Rows(iRow)(4))
                    dtModelData = oCompData.GetModelData(iCompTypeID, ModelCode, oSettings.DrawingUnit, True)

                    ' One Accessory is built per unit of quantity, so a quantity of zero adds
                    ' nothing. For example, rows with quantities 2 and 1 give three accessories
                    ' named AccessoryID0, AccessoryID1 and AccessoryID2.
                    For iQty = 0 To iQuantity - 1
                        oModelData = New HyDrawSystem.ModelData()
                        oAccessory = New HyDrawSystem.Accessory()
                        eUnit = oSettings.DrawingUnit

                        ' Column 0 is skipped, and values are read from the first row of the model
                        ' data only. If any lookup for a column fails, that property is silently
                        ' left out.
                        For iCol = 1 To dtModelData.Columns.Count - 1
                            Try
                                oAccPropSpec = New HyDrawSystem.PropertySpec()
                                oAccPropSpec.InternalName = dtModelData.Columns(iCol).ToString()
                                oAccPropSpec.Name = oCompData.GetPropertyDisplayname(dtModelData.Columns(iCol).ToString(), eUnit)
                                oAccPropSpec.Value = dtModelData.Rows(0)(iCol).ToString()
                                oAccPropSpec.InitalValue = dtModelData.Rows(0)(iCol).ToString()
                                ' The sort key is the row index plus the copy index, so keys can
                                ' repeat. Row 0, copy 1 and row 1, copy 0 both get 1.
                                oAccPropSpec.SortKey = iRow + iQty
                                oAccPropSpec.UnitCategory = oCompData.GetPropertyUnitCategoryID(oAccPropSpec.InternalName)
                                oAccPropSpec.Datatype = CType(oCompData.GetPropertyDataTypeID(oAccPropSpec.InternalName), HyDrawSystem.PropertySpec.EnumDataType)
                                oModelData.AddProperty(oAccPropSpec)
                            Catch ex As System.Exception
                            End Try
                        Next

                        oAccessory.ModelData = oModelData
                        ' This lookup needs a "ModelCode" column to have been added above. Without
                        ' it the exception reaches the outer Catch, and the whole XML becomes
                        ' empty.
                        oAccessory.LinkedData = oSymbolProp.GetDataLinkedToModel(oModelData("ModelCode").Value)
                        oAccessory.ComponentType = oCompData.GetCompTypeFromCompTypeID(iCompTypeID)
                        oAccessory.NameID = "AccessoryID" & iAccessoryCount
                        oAccessory.ComponentCode = CStr(oCompData.GetComponentCodeFromComponentType(oAccessory.ComponentType))
                        oAccessories.Add(oAccessory, False)
                        iAccessoryCount = iAccessoryCount + 1
                    Next
                Next

                ' The selection form is created only when at least one accessory was built. It
                ' receives the same collection that is serialized right after it.
                If oAccessories.Count > 0 Then
                    frmLinkedAccessories = New HyDrawCAD_DataInterface.FLinkedAccessories()
                    frmLinkedAccessories.SelectLinkedAccessories(oAccessories, strModelCode, SymbolType, oSettings.DrawingUnit, False)
                    frmLinkedAccessories = Nothing
                End If

                strXML = strXML & oSymbolProp.GetAccessoriesString(oAccessories)

                oAccessories = Nothing
                dtLinkedAccessories = Nothing
                oModelData = Nothing
            End If

            strXML = strXML & "</Component>"
            GenerateXMLString = strXML
        Catch ex As System.Exception
            GenerateXMLString = String.Empty
        End Try
    End Function

    Private Function ReplaceSpecialCharatersInXmlString(ByVal s As String) As String
        ' "&" must be replaced first, or the "&" in the entities added below would be escaped
        ' again. "<a&b>" becomes "&lt;a&amp;b&gt;".
        s = s.Replace("&", "&amp;")
        s = s.Replace("<", "&lt;")
        s = s.Replace(">", "&gt;")
        ' The two quote replacements keep values from ending the double-quoted attribute early.
        ' For example, O'Ring "A" becomes O&apos;Ring &quot;A&quot;.
        s = s.Replace("""", "&quot;")
        s = s.Replace("'", "&apos;")
        Return s
    End Function


End Class
