' Marks a polyline as an envelope component of the drawing system. AddEnvelopeProperties drives
' the flow: GenerateXMLforEnvelope builds an XML description of the component, drawing unit names
' from GetUnitForInsertSymbol, accessory data from GetEnvAccessoriesString and
' GetEnvLinkedDataXML, and escaping text through ReplaceSpecialCharatersInXmlString. The XML is
' cut into binary chunks, which AddXRecordToSmrtEnvelope stores in an Xrecord of the polyline's
' extension dictionary. The item ID text, the other display texts and a balloon are then added in
' the same transaction. The methods share the class's current document, settings object and symbol
' property helper; the remaining members clone an entity in the current space and refresh
' connection lines attached to an envelope.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports HyDrawCAD2021_Utility
Imports RenneRo
Imports HyDrawCAD_DataInterface
Imports HyDrawSystem
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager
Imports System.Text.RegularExpressions

Partial Public Class CCommand

#Region "Smart Components"

    ''' <summary>
    ''' All database changes run inside the one transaction started here: the Xrecord, the display
    ''' texts and the balloon are committed together at the end or discarded together. The entity
    ''' must be a Polyline that is already open, because it is cast to Polyline and upgraded for
    ''' write further down. A failed cast is not an AutoCAD exception, so it escapes the Catch;
    ''' Finally still disposes the uncommitted transaction, which discards its changes.
    ''' </summary>
    Private Function AddEnvelopeProperties(oEntity As Entity) As Boolean
        Dim XmlDataEncoder As System.Text.UTF8Encoding
        Dim Db As Database = acDoc.Database
        Dim DataIntCompData As New HyDrawCAD_DataInterface.ComponentData
        Dim acTrans As Transaction = Db.TransactionManager.StartTransaction()
        Dim ResBuff As New ResultBuffer

        Try
            Dim TypeCode(0) As Short
            Dim TypeValue(0) As Object
            Dim i As Integer = 0

            Dim mCompgroup As String
            Dim mCompType As String
            Dim mTypeID As Integer
            Dim mAppName As String

            Dim oDataReader As DataTable

            Dim XmlBytes() As Byte

            Dim XmlBytes127() As Byte

            Dim intAppID As Integer
            Dim oHyDrawGen As New HyDrawCAD_DataInterface.HyDrawGenData

            ' The application ID, resolved from the application name in the current settings, keys
            ' every later component-type lookup and the saved display properties.
            mAppName = oUtility.Application
            intAppID = oHyDrawGen.GetApplicationID(mAppName)

            Dim MixXmlData As String
            ' The whole component description is produced as one string, and it is the only data
            ' written into the Xrecord.
            MixXmlData = GenerateXMLforEnvelope(oEntity, DataIntCompData, intAppID)

            If Not oHyDrawGen Is Nothing Then
                oHyDrawGen.Dispose()
                oHyDrawGen = Nothing
            End If

            ' The first buffer entry names the record. The XML bytes follow as binary chunk
            ' entries, so rebuilding the XML means joining, in order, every chunk after this first
            ' entry.
            ResBuff.Add(New TypedValue(CInt(ResultCode.XDataRegAppName), EnvelopeXdataAppName))

            XmlDataEncoder = New System.Text.UTF8Encoding()
            ' Working buffer for full 127-byte chunks; the last, shorter chunk gets its own array
            ' sized to what remains.
            XmlBytes127 = New Byte(126) {}
            Dim StartIndex As Integer = 0
            XmlBytes = XmlDataEncoder.GetBytes(MixXmlData)

            ' The upper bound applies CInt to a floating division, which rounds to nearest, so the
            ' loop may run once more than there are chunks; the ElseIf guard makes that extra pass
            ' add nothing. Example: 300 bytes gives CInt(299/127) = CInt(2.35) = 2, and passes 0
            ' to 2 add chunks of 127, 127 and 46 bytes. With 127 bytes, CInt(0.99) = 1: the first
            ' pass adds one 127-byte chunk through the ElseIf branch and the second pass adds
            ' nothing.
            For a As Integer = 0 To CInt((XmlBytes.Length - 1) / 127)
                ' The test is strictly less than, so a final block of exactly 127 bytes falls to
                ' the branch below, which copies it into a fresh array of that size.
                If StartIndex < XmlBytes.Length - 127 Then
                    Array.Copy(XmlBytes, StartIndex, XmlBytes127, 0, 127)
                    ResBuff.Add(New TypedValue(CInt(ResultCode.XDataBinaryChunk), XmlBytes127))
                    StartIndex = StartIndex + 127
                ElseIf StartIndex < XmlBytes.Length Then
                    Dim iLeft As Integer = XmlBytes.Length - StartIndex
                    XmlBytes127 = New Byte(iLeft - 1) {}
                    Array.Copy(XmlBytes, StartIndex, XmlBytes127, 0, iLeft)
                    ResBuff.Add(New TypedValue(CInt(ResultCode.XDataBinaryChunk), XmlBytes127))
                    ' Moving past the end keeps every later pass out of both branches.
                    StartIndex = StartIndex + 127
                End If
            Next

            ' The record is stored under the same name that the buffer's first entry carries.
            AddXRecordToSmrtEnvelope(acTrans, CType(oEntity, Polyline), ResBuff)

            Dim dUnitSize As Double
            ' The settings are read again from the document, replacing the object the class holds.
            ' The drawing's unit system then picks the text size for the additional display
            ' properties; the item ID text uses its own size setting instead.
            oUtility = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
            If oUtility.DrawingUnit = Settings.EnumUnitType.kImperial Then
                dUnitSize = oUtility.DisplayTextSizeIN
            Else
                dUnitSize = oUtility.DisplayTextSizeMM
            End If

            Dim oDisplayProp As HyDrawSystem.PropertySpec
            ' Item ID is always the first display text and is added on its own, ahead of the
            ' properties from the database.
            oDisplayProp = New HyDrawSystem.PropertySpec("ItemID", "Item ID")

            Dim strHdl As String

            ' Resolves the component type the same way GenerateXMLforEnvelope does: the first row
            ' for the Envelope group, else the literal Envelope, and Miscellaneous when that type
            ' has no ID. Both resolutions must stay in step so the saved display properties match
            ' the type written into the XML. In the Miscellaneous case mTypeID stays zero and is
            ' passed unchanged to the display property query.
            oDataReader = DataIntCompData.GetComponentTypeFromComponentGroup("Envelope", intAppID)

            If oDataReader.Rows.Count > 0 Then
                mCompType = CStr(oDataReader.Rows(0).Item(0))
            Else
                mCompType = "Envelope"
            End If

            mTypeID = DataIntCompData.GetCompTypeIDFromCompType(mCompType, intAppID)
            If mTypeID = 0 Then
                mCompType = "Miscellaneous"
            End If

            oDataReader = Nothing

            ' The item ID shown in the drawing comes from the objects manager for this entity,
            ' through a different call than the ItemID value written into the XML.
            oDisplayProp.Value = HyDrawObjectsManager.GetNewItemID(oEntity.ObjectId, True, "", "")
            oDisplayProp.Visible = True

            ' The handle of the new text is recorded against the polyline under the property's
            ' internal name, which pairs each display text with the property it shows.
            strHdl = oSymbolProperty.AddEnvelopeOtherDisplayText(acTrans, CType(oEntity, Polyline), oDisplayProp, oUtility.ItemIDTextSize)

            oSymbolProperty.AddEnvelopeDisplayTextHandle(CType(oEntity, Polyline), oDisplayProp.InternalName, strHdl)

            Call oSymbolProperty.DrawEnvelopeBalloon(acTrans, CType(oEntity, Polyline), oUtility.BalloonType)

            ' Only GUID-based naming writes the used ID back into the document.
            If oUtility.NamingStyle = Settings.EnumNamingStyle.GUIDBased Then
                CUtility.SaveLastItemIDUsed(oDisplayProp.Value, acDoc)
            End If

            oDataReader = Nothing
            ' Column 1 of each row supplies the internal name and column 2 the display name. A
            ' text is added at the unit-based size for each row and its handle is registered. The
            ' property list is saved only when the query returned a table.
            oDataReader = DataIntCompData.GetComponentDisplayProperties(mTypeID)

            If Not oDataReader Is Nothing Then
                For i = 0 To oDataReader.Rows.Count - 1
                    oDisplayProp = New PropertySpec(CStr(oDataReader.Rows(i).Item(1)), CStr(oDataReader.Rows(i).Item(2)))
                    strHdl = oSymbolProperty.AddEnvelopeOtherDisplayText(acTrans, CType(oEntity, Polyline), oDisplayProp, dUnitSize)
                    oSymbolProperty.AddEnvelopeDisplayTextHandle(CType(oEntity, Polyline), oDisplayProp.InternalName, strHdl)
                Next
                oSymbolProperty.SaveDisplayProperties(oEntity, mAppName, intAppID, mCompType, 1)
            End If

            ' Reached only when no step above threw; an AutoCAD exception aborts everything added
            ' in this call.
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            ResBuff.Dispose()
        End Try

        ' Runs after the transaction is closed, whether it committed or aborted; an exception of
        ' any other type propagates past this point.
        If Not DataIntCompData Is Nothing Then
            DataIntCompData.Dispose()
            DataIntCompData = Nothing
        End If
    End Function

    ''' <summary>
    ''' Stores the buffer as the data of an Xrecord keyed by the envelope application name in the
    ''' polyline's extension dictionary, either replacing the data of an existing record or creating
    ''' a new one. The polyline must be open in acTrans. Read mode is enough, because each object is
    ''' upgraded to write only while it changes and is then downgraded again.
    ''' </summary>
    Private Sub AddXRecordToSmrtEnvelope(ByVal acTrans As Transaction, ByVal acLine As Polyline, ByVal BufferIn As ResultBuffer)
        Dim xRec As Xrecord

        ' Any failure in this method is caught and dropped, so the caller carries on with the
        ' display texts even when nothing was stored.
        Try
            ' A polyline without an extension dictionary gets one first, and creating it needs
            ' write access.
            If acLine.ExtensionDictionary.IsNull = True Then
                acLine.UpgradeOpen()
                acLine.CreateExtensionDictionary()
                acLine.DowngradeOpen()
            End If

            Dim plnDict As DBDictionary = CType(acTrans.GetObject(acLine.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
            Dim xRecID As ObjectId

            ' GetAt throws when the key is absent, so the Catch branch is the path that creates
            ' the record on first use.
            Try
                xRecID = plnDict.GetAt(EnvelopeXdataAppName)
                xRec = CType(acTrans.GetObject(xRecID, OpenMode.ForRead), Xrecord)
                xRec.UpgradeOpen()
                xRec.Data = BufferIn
                xRec.DowngradeOpen()
            Catch
                xRec = New Xrecord
                xRec.Data = BufferIn
                plnDict.UpgradeOpen()
                plnDict.SetAt(EnvelopeXdataAppName, xRec)
                plnDict.DowngradeOpen()
                ' SetAt makes the dictionary the record's owner. Registering the record with the
                ' transaction means it is committed or discarded along with the caller's other
                ' changes.
                acTrans.AddNewlyCreatedDBObject(xRec, True)
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds the component description as an XML string. The Component root holds
    ''' InternalProperties, ModelData, DesignData and an Accessories block. Many attribute values
    ''' pass through ReplaceSpecialCharatersInXmlString before being placed between double quotes.
    ''' </summary>
    Private Function GenerateXMLforEnvelope(ByVal oEntity As Entity, ByVal DataIntCompData As ComponentData, _
            ByVal AppID As Integer) As String
        Dim mCompTypeID As Integer

        Dim mComponentType As String
        Dim mCompGroup As String
        Dim oDisplayProps As Properties
        Dim oProp As PropertySpec
        Dim oDesignProps As Properties

        Dim oDataReader As DataTable
        Dim Hdl As String

        Dim oSettings As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(acDoc)
        Dim stPlanUnitInternalName As String
        Dim stAltUnitInternalName As String

        Dim oUnit As HyDrawSystem.Utilities.EnumUnitType
        Dim strModelCode As String
        Dim strComponentCode As String = String.Empty
        strComponentCode = String.Empty

        mCompGroup = "Envelope"

        ' The component type is the first column of the first row for the Envelope group, with
        ' Envelope as the fallback; a type whose ID is 0 is written as Miscellaneous.
        oDataReader = DataIntCompData.GetComponentTypeFromComponentGroup("Envelope", AppID)

        If oDataReader.Rows.Count > 0 Then
            mComponentType = CStr(oDataReader.Rows(0).Item(0))
        Else
            mComponentType = "Envelope"
        End If

        mCompTypeID = DataIntCompData.GetCompTypeIDFromCompType(mComponentType, AppID)
        If mCompTypeID = 0 Then
            mComponentType = "Miscellaneous"
        End If

        oDataReader = Nothing

        ' Both property sets are queried for the drawing's unit system, so the values and units in
        ' the XML follow the imperial or metric setting.
        oUnit = oSettings.DrawingUnit
        oDisplayProps = DataIntCompData.GetPropertiesInsertSymbol(mComponentType, AppID, oUnit, "")
        oDesignProps = DataIntCompData.GetComponentDesignProperties(mComponentType, AppID, oUnit)

        strModelCode = String.Empty

        Try
            If oDisplayProps.PropertyCount > 0 Then
                strModelCode = oDisplayProps("ModelCode").Value
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            strModelCode = String.Empty
        End Try

        ' Every Property element carries InternalName, DisplayName, Value, SortKey and DataType;
        ' the ModelData and DesignData entries also carry unit attributes and DisplayInDrawing.
        Dim MixData As String = "<Component>"

        MixData = MixData & "<InternalProperties>"

        MixData = MixData & "<Property"
        MixData = MixData & " InternalName = " & Chr(34) & "SymbolName" & Chr(34)
        MixData = MixData & " DisplayName = " & Chr(34) & "Symbol Name" & Chr(34)
        MixData = MixData & " Value = " & Chr(34) & "Envelope" & Chr(34)
        MixData = MixData & " SortKey = " & Chr(34) & "" & Chr(34)
        MixData = MixData & " DataType = " & Chr(34) & "" & Chr(34)
        MixData = MixData & "></Property>"

        MixData = MixData & "<Property"
        MixData = MixData & " InternalName = " & Chr(34) & "ComponentType" & Chr(34)
        MixData = MixData & " DisplayName = " & Chr(34) & "Component Type" & Chr(34)
        MixData = MixData & " Value = " & Chr(34) & mComponentType & Chr(34)
        MixData = MixData & " SortKey = " & Chr(34) & "" & Chr(34)
        MixData = MixData & " DataType = " & Chr(34) & "" & Chr(34)
        MixData = MixData & "></Property>"

        MixData = MixData & "<Property"
        MixData = MixData & " InternalName = " & Chr(34) & "ComponentGroup" & Chr(34)
        MixData = MixData & " DisplayName = " & Chr(34) & "Component Group" & Chr(34)
        MixData = MixData & " Value = " & Chr(34) & mCompGroup & Chr(34)
        MixData = MixData & " SortKey = " & Chr(34) & "" & Chr(34)
        MixData = MixData & " DataType = " & Chr(34) & "" & Chr(34)
        MixData = MixData & "></Property>"

        ' ComponentCode is written only when the naming style is not design-notes based and
        ' grouping by component code is on; otherwise strComponentCode stays empty.
        If oSettings.NamingStyle <> Settings.EnumNamingStyle.HyDrawDesignNotes Then
            If oSettings.GroupByComponentCode = True Then
                strComponentCode = CStr(DataIntCompData.GetComponentCodeFromComponentType(mComponentType))

                MixData = MixData & "<Property"
                MixData = MixData & " InternalName = " & Chr(34) & "ComponentCode" & Chr(34)
                MixData = MixData & " DisplayName = " & Chr(34) & "Component Code" & Chr(34)
                MixData = MixData & " Value = " & Chr(34) & ReplaceSpecialCharatersInXmlString(strComponentCode) & Chr(34)
                MixData = MixData & " SortKey = " & Chr(34) & "" & Chr(34)
                MixData = MixData & " DataType = " & Chr(34) & "" & Chr(34)
                MixData = MixData & "></Property>"
            End If
        End If

        MixData = MixData & "<Property"
        MixData = MixData & " InternalName = " & Chr(34) & "AddinSourceID" & Chr(34)
        MixData = MixData & " DisplayName = " & Chr(34) & "AddinSourceID" & Chr(34)
        MixData = MixData & " Value = " & Chr(34) & "00" & Chr(34)
        MixData = MixData & " SortKey = " & Chr(34) & "" & Chr(34)
        MixData = MixData & " DataType = " & Chr(34) & "" & Chr(34)
        MixData = MixData & "></Property>"

        MixData = MixData & "<Property"
        MixData = MixData & " InternalName = " & Chr(34) & "AppVersion" & Chr(34)
        MixData = MixData & " DisplayName = " & Chr(34) & "Application Version" & Chr(34)
        MixData = MixData & " Value = " & Chr(34) & "01" & Chr(34)
        MixData = MixData & " SortKey = " & Chr(34) & "" & Chr(34)
        MixData = MixData & " DataType = " & Chr(34) & "" & Chr(34)
        MixData = MixData & "></Property>"

        MixData = MixData & "<Property"
        MixData = MixData & " InternalName = " & Chr(34) & "IncludedinPartsList" & Chr(34)
        MixData = MixData & " DisplayName = " & Chr(34) & "IncludedinPartsList" & Chr(34)
        MixData = MixData & " Value = " & Chr(34) & "True" & Chr(34)
        MixData = MixData & " SortKey = " & Chr(34) & "" & Chr(34)
        MixData = MixData & " DataType = " & Chr(34) & "" & Chr(34)
        MixData = MixData & "></Property>"

        MixData = MixData & "<Property"
        MixData = MixData & " InternalName = " & Chr(34) & "IncludedAccessoriesinPartsList" & Chr(34)
        MixData = MixData & " DisplayName = " & Chr(34) & "IncludedAccessoriesinPartsList" & Chr(34)
        MixData = MixData & " Value = " & Chr(34) & "True" & Chr(34)
        MixData = MixData & " SortKey = " & Chr(34) & "" & Chr(34)
        MixData = MixData & " DataType = " & Chr(34) & "" & Chr(34)
        MixData = MixData & "></Property>"

        MixData = MixData & "<Property"
        MixData = MixData & " InternalName = " & Chr(34) & "ItemID" & Chr(34)
        MixData = MixData & " DisplayName = " & Chr(34) & "Item ID" & Chr(34)

        ' This is the same condition as above, so strComponentCode is set whenever this branch
        ' runs. The ID is the component code followed by the result of GetNewItemIDComponentCode;
        ' for example, code ENV and a returned 12 give ENV12. Otherwise the document's next item
        ' ID is used as is.
        If oSettings.NamingStyle <> Settings.EnumNamingStyle.HyDrawDesignNotes And oSettings.GroupByComponentCode = True Then
            MixData = MixData & " Value = " & Chr(34) & ReplaceSpecialCharatersInXmlString(strComponentCode & CUtility.GetNewItemIDComponentCode(acDoc, mComponentType, strComponentCode)) & Chr(34)
        Else
            MixData = MixData & " Value = " & Chr(34) & CUtility.GetNewItemID(acDoc) & Chr(34)
        End If

        MixData = MixData & " SortKey = " & Chr(34) & "" & Chr(34)
        MixData = MixData & " DataType = " & Chr(34) & "" & Chr(34)
        MixData = MixData & "></Property>"

        MixData = MixData & "<Property"
        MixData = MixData & " InternalName = " & Chr(34) & "AssemblyID" & Chr(34)
        ' This display name is looked up in the resource manager rather than written as a literal.
        MixData = MixData & " DisplayName = " & Chr(34) & GetResManagerObject().GetString("AssemblyID") & Chr(34)
        MixData = MixData & " Value = " & Chr(34) & "" & Chr(34)
        MixData = MixData & " SortKey = " & Chr(34) & "" & Chr(34)
        MixData = MixData & " DataType = " & Chr(34) & "" & Chr(34)
        MixData = MixData & "></Property>"

        MixData = MixData & "</InternalProperties>"

        ' These two variables receive unit internal names ByRef from GetUnitForInsertSymbol. Each
        ' call overwrites them, and a property with no unit category sets them to empty.
        stPlanUnitInternalName = String.Empty
        stAltUnitInternalName = String.Empty

        MixData = MixData & "<ModelData>"

        ' Requires a non-null set from GetPropertiesInsertSymbol; a set with no properties writes
        ' an empty ModelData element.
        For i As Integer = 0 To oDisplayProps.PropertyCount - 1
            oProp = oDisplayProps(i)

            MixData = MixData & "<Property"
            MixData = MixData & " InternalName = " & Chr(34) & oProp.InternalName & Chr(34)
            MixData = MixData & " DisplayName = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oProp.Name) & Chr(34)

            ' A blank Description in the model data is filled with the component type name.
            If oProp.Value.Trim() = String.Empty And oProp.InternalName = "Description" Then
                MixData = MixData & " Value = " & Chr(34) & mComponentType & Chr(34)
            Else
                MixData = MixData & " Value = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oProp.Value) & Chr(34)
            End If

            MixData = MixData & " SortKey = " & Chr(34) & oProp.SortKey & Chr(34)
            MixData = MixData & " DataType = " & Chr(34) & oProp.Datatype & Chr(34)
            MixData = MixData & " UnitCategory = " & Chr(34) & oProp.UnitCategory & Chr(34)
            ' This call sets stPlanUnitInternalName as a side effect, so this attribute must be
            ' built before PmUnitInternalName on the next line. The alternate pair below works the
            ' same way.
            MixData = MixData & " PrimaryUnit = " & Chr(34) & GetUnitForInsertSymbol(oProp.UnitCategory, stPlanUnitInternalName, True) & Chr(34)
            MixData = MixData & " PmUnitInternalName = " & Chr(34) & stPlanUnitInternalName & Chr(34)
            MixData = MixData & " AlternateUnit = " & Chr(34) & GetUnitForInsertSymbol(oProp.UnitCategory, stAltUnitInternalName, False) & Chr(34)
            MixData = MixData & " AltUnitInternalName = " & Chr(34) & stAltUnitInternalName & Chr(34)
            MixData = MixData & " DisplayInDrawing = " & Chr(34) & oProp.Displayable & Chr(34)
            MixData = MixData & "></Property>"
            oProp = Nothing
        Next

        MixData = MixData & "</ModelData>"

        MixData = MixData & "<DesignData>"

        ' Design properties are optional; a null set yields an empty DesignData element.
        If Not oDesignProps Is Nothing Then
            For i As Integer = 0 To oDesignProps.PropertyCount - 1
                oProp = oDesignProps(i)

                MixData = MixData & "<Property"
                MixData = MixData & " InternalName = " & Chr(34) & oProp.InternalName & Chr(34)
                MixData = MixData & " DisplayName = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oProp.Name) & Chr(34)
                MixData = MixData & " Value = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oProp.Value) & Chr(34)
                MixData = MixData & " SortKey = " & Chr(34) & oProp.SortKey & Chr(34)
                MixData = MixData & " DataType = " & Chr(34) & oProp.Datatype & Chr(34)
                MixData = MixData & " UnitCategory = " & Chr(34) & oProp.UnitCategory & Chr(34)
                MixData = MixData & " PrimaryUnit = " & Chr(34) & GetUnitForInsertSymbol(oProp.UnitCategory, stPlanUnitInternalName, True) & Chr(34)
                MixData = MixData & " PmUnitInternalName = " & Chr(34) & stPlanUnitInternalName & Chr(34)
                MixData = MixData & " AlternateUnit = " & Chr(34) & GetUnitForInsertSymbol(oProp.UnitCategory, stAltUnitInternalName, False) & Chr(34)
                MixData = MixData & " AltUnitInternalName = " & Chr(34) & stAltUnitInternalName & Chr(34)
                MixData = MixData & " DisplayInDrawing = " & Chr(34) & oProp.Displayable & Chr(34)
                MixData = MixData & "></Property>"
                oProp = Nothing
            Next
        End If

        MixData = MixData & "</DesignData>"

        ' The Accessories block is appended as a complete element after DesignData and before the
        ' root closes.
        MixData = MixData & GetEnvAccessoriesString()

        MixData = MixData & "</Component>"

        Return MixData

    End Function

    ''' <summary>
    ''' Resolves a unit category to the display name of its primary or alternate unit for the
    ''' drawing's unit system, and returns that unit's internal name through InternalName. A
    ''' category ID of zero or less, or a category that is not found, gives empty strings for both.
    ''' Example: with imperial drawing units and IsPrimaryUnit False, InternalName receives the
    ''' category's AlternateUnitImperial and the result is that unit's display name.
    ''' </summary>
    Public Function GetUnitForInsertSymbol(ByVal CategoryID As Integer, ByRef InternalName As String, _
                                   ByVal IsPrimaryUnit As Boolean) As String
        Dim oUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.UnitCategory

        Dim stAlternateUnit As String
        Dim oSettings As HyDrawCAD2021_Utility.Settings

        If CategoryID > 0 Then

            oUnitCategory = New HyDrawCAD2021_Utility.HyDrawUnits(acDoc, False).Categories.UnitCategory(CategoryID)

            If Not oUnitCategory Is Nothing Then

                oSettings = CUtility.ReadData(acDoc)

                Dim stPrimaryUnit As String
                Dim stPrimaryUnitIName As String
                Dim stAlternateUnitIName As String

                stPrimaryUnit = String.Empty
                stAlternateUnit = String.Empty

                If oSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
                    stPrimaryUnitIName = oUnitCategory.PrimaryUnitImperial
                    stAlternateUnitIName = oUnitCategory.AlternateUnitImperial
                Else
                    stPrimaryUnitIName = oUnitCategory.PrimaryUnitMetric
                    stAlternateUnitIName = oUnitCategory.AlternateUnitMetric
                End If

                ' A failed lookup leaves the display name empty, but the internal name is still
                ' returned. If the primary lookup throws, the alternate lookup is skipped, so both
                ' display names stay empty.
                Try
                    stPrimaryUnit = oUnitCategory.UnitByInternalName(stPrimaryUnitIName).DisplayName
                    stAlternateUnit = oUnitCategory.UnitByInternalName(stAlternateUnitIName).DisplayName
                Catch

                End Try

                If IsPrimaryUnit = True Then
                    InternalName = stPrimaryUnitIName
                    Return stPrimaryUnit
                Else
                    InternalName = stAlternateUnitIName
                    Return stAlternateUnit
                End If
            End If
        End If

        InternalName = String.Empty

        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns only a display name, taken from the unit converter rather than the category's unit
    ''' list. The category must exist, because its unit names are read directly. IDs of zero or less
    ''' give an empty string.
    ''' </summary>
    Public Function GetUnit(ByVal CategoryID As Integer, ByVal IsPrimaryUnit As Boolean) As String
        If CategoryID > 0 Then
            Dim acUnits As New HyDrawCAD2021_Utility.HyDrawUnits(acDoc, False)
            Dim oUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.UnitCategory
            Dim unitConvert As HyDraw_UnitConverter.HyDrawUnit

            oUnitCategory = acUnits.Categories.UnitCategory(CategoryID)

            Dim oSettings As HyDrawCAD2021_Utility.Settings

            oSettings = CUtility.ReadData(acDoc)

            Dim stPrimaryUnit As String
            Dim stPrimaryUnitIName As String
            Dim stAlternateUnit As String
            Dim stAlternateUnitIName As String

            stPrimaryUnit = String.Empty
            stAlternateUnit = String.Empty

            If oSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
                stPrimaryUnitIName = oUnitCategory.PrimaryUnitImperial
                stAlternateUnitIName = oUnitCategory.AlternateUnitImperial
            Else
                stPrimaryUnitIName = oUnitCategory.PrimaryUnitMetric
                stAlternateUnitIName = oUnitCategory.AlternateUnitMetric
            End If

            unitConvert = New HyDraw_UnitConverter.HyDrawUnit()
            stPrimaryUnit = unitConvert.GetUnitDisplayName(stPrimaryUnitIName)
            stAlternateUnit = unitConvert.GetUnitDisplayName(stAlternateUnitIName)

            unitConvert = Nothing

            If IsPrimaryUnit = True Then
                Return stPrimaryUnit
            Else
                Return stAlternateUnit
            End If
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Serializes each accessory of a newly constructed Accessories collection into an Accessories
    ''' element, with the accessory's model data and, when present, its linked data.
    ''' </summary>
    Public Function GetEnvAccessoriesString() As String
        Dim mDataMix As String = String.Empty

        Dim oAccessories As New HyDrawSystem.Accessories()
        Dim DataIntCompData As New ComponentData

        mDataMix = "<Accessories>"

        For Each oAccessory As HyDrawSystem.Accessory In oAccessories
            mDataMix = mDataMix & "<Accessory Comptype = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oAccessory.ComponentType) & Chr(34)
            mDataMix = mDataMix & " Application = " & Chr(34) & oAccessory.Application & Chr(34)
            mDataMix = mDataMix & " ItemID = " & Chr(34) & oAccessory.ItemID.Value & Chr(34)
            ' The component code is looked up for each accessory through this method's own
            ' ComponentData instance, which is disposed once all accessories are written.
            mDataMix = mDataMix & " ComponentCode = " & Chr(34) & ReplaceSpecialCharatersInXmlString(CStr(DataIntCompData.GetComponentCodeFromComponentType(oAccessory.ComponentType))) & Chr(34)
            mDataMix = mDataMix & ">"
            mDataMix = mDataMix & "<ModelData>"

            For j As Integer = 0 To oAccessory.ModelData.Count - 1
                mDataMix = mDataMix & "<Property"
                mDataMix = mDataMix & " InternalName = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oAccessory.ModelData(j).InternalName) & Chr(34)
                mDataMix = mDataMix & " DisplayName = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oAccessory.ModelData(j).Name) & Chr(34)
                ' A Nothing value leaves out the Value attribute entirely, so the attribute may be
                ' absent in accessory model data.
                If Not oAccessory.ModelData(j).Value Is Nothing Then
                    mDataMix = mDataMix & " Value = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oAccessory.ModelData(j).Value) & Chr(34)
                End If
                mDataMix = mDataMix & " DisplayInDrawing = " & Chr(34) & oAccessory.ModelData(j).Displayable & Chr(34)
                mDataMix = mDataMix & " SortKey = " & Chr(34) & oAccessory.ModelData(j).SortKey & Chr(34)
                mDataMix = mDataMix & " DataType = " & Chr(34) & oAccessory.ModelData(j).Datatype & Chr(34)
                mDataMix = mDataMix & "></Property>"
            Next

            mDataMix = mDataMix & "</ModelData>"

            ' Linked data is nested inside the Accessory element, after its ModelData.
            If Not oAccessory.LinkedData Is Nothing Then
                mDataMix = mDataMix & GetEnvLinkedDataXML(oAccessory.LinkedData)
            End If

            mDataMix = mDataMix & "</Accessory>"
        Next

        mDataMix = mDataMix & "</Accessories>"

        If Not DataIntCompData Is Nothing Then
            DataIntCompData.Dispose()
        End If

        Return mDataMix
    End Function

    ''' <summary>
    ''' Writes linked documents and linked geometries with the same LinkedDocument element shape,
    ''' told apart only by their parent element. A Nothing list leaves its wrapper empty, but both
    ''' wrappers are written every time.
    ''' </summary>
    Private Function GetEnvLinkedDataXML(ByVal DocsLinkedToModel As LinkedData) As String
        Dim oLinkedDocument As LinkedDocument

        Dim mData As String

        mData = "<LinkedData>"

        mData = mData & "<LinkedDocuments>"

        If Not DocsLinkedToModel.LinkedDocuments Is Nothing Then
            For Each oLinkedDocument In DocsLinkedToModel.LinkedDocuments
                mData = mData & "<LinkedDocument FolderPath = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oLinkedDocument.FolderPath) & Chr(34)
                mData = mData & " FileName = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oLinkedDocument.FileName) & Chr(34)
                mData = mData & " Description = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oLinkedDocument.Description) & Chr(34)
                mData = mData & "></LinkedDocument>"
            Next
        End If

        mData = mData & "</LinkedDocuments>"

        mData = mData & "<LinkedGeometries>"

        If Not DocsLinkedToModel.LinkedGeometries Is Nothing Then
            For Each oLinkedDocument In DocsLinkedToModel.LinkedGeometries
                mData = mData & "<LinkedDocument FolderPath = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oLinkedDocument.FolderPath) & Chr(34)
                mData = mData & " FileName = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oLinkedDocument.FileName) & Chr(34)
                mData = mData & " Description = " & Chr(34) & ReplaceSpecialCharatersInXmlString(oLinkedDocument.Description) & Chr(34)
                mData = mData & "></LinkedDocument>"
            Next
        End If

        mData = mData & "</LinkedGeometries>"

        mData = mData & "</LinkedData>"

        Return mData
    End Function

    ''' <summary>
    ''' Escapes the five characters that are special in XML so a value can sit inside a
    ''' double-quoted attribute; the input must not be Nothing, since Replace is called on it
    ''' directly.
    ''' </summary>
    Private Function ReplaceSpecialCharatersInXmlString(ByVal s As String) As String
        ' The ampersand must be replaced first, or the entities added below would be escaped
        ' again. Example: "a<b" becomes "a&lt;b", not "a&amp;lt;b".
        s = s.Replace("&", "&amp;")
        s = s.Replace("<", "&lt;")
        s = s.Replace(">", "&gt;")
        s = s.Replace("""", "&quot;")
        s = s.Replace("'", "&apos;")

        Return s
    End Function


    ''' <summary>
    ''' Deep-clones one entity into the current space in its own transaction and gives the copy ACI
    ''' color 2, which is yellow. No displacement is applied, so the clone keeps the source geometry
    ''' and lies on top of the original.
    ''' </summary>
    Public Sub CopyMove(ByVal sourceId As ObjectId)
        Dim acCurDb As Database
        Dim acCurEd As Editor

        acCurDb = acDoc.Database
        acCurEd = acDoc.Editor

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim bTbl As BlockTableRecord
            bTbl = CType(acTrans.GetObject(acCurDb.CurrentSpaceId,
                                        OpenMode.ForWrite), BlockTableRecord)

            Dim acEnt As Entity
            Dim acEntCopy As Entity

            acEnt = CType(acTrans.GetObject(sourceId, OpenMode.ForRead),
                                         Entity)

            Dim ids As New ObjectIdCollection
            ids.Add(sourceId)
            Dim idMap As New IdMapping
            ' The ID map pairs each source ID with its clone, so the copy is found by looking up
            ' sourceId.
            acCurDb.DeepCloneObjects(ids, acCurDb.CurrentSpaceId, idMap, False)
            acEntCopy = CType(acTrans.GetObject(idMap(sourceId).Value, OpenMode.ForRead),
                                            Entity)
            ' The clone is fetched for read and then upgraded, because changing its color needs
            ' write access.
            acEntCopy.UpgradeOpen()
            acEntCopy.ColorIndex = 2
            acTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Resets the shared oConnCompletedCollection, gathers the connection lines found for this
    ''' envelope, and updates them only when at least one exists. The settings and connection
    ''' helpers are created fresh on each call, and the line data object is disposed after the
    ''' update step whether or not anything changed.
    ''' </summary>
    Public Sub UpdateConnectionOnEnvelope(ByVal EnvelopeLine As Polyline)
        oConnCompletedCollection = New ObjectIdCollection
        Dim oConnLineData As New HyDrawCAD_DataInterface.ConnectionLineData
        Dim oConnPro As New HyDrawCAD_Connections.ConnectionProperties(acDoc)
        Dim oUtil As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(acDoc)

        Dim oHyDrawConnLineCol As ObjectIdCollection = SelectAllHyDrawConnectionLinesForEnv(acDoc, EnvelopeLine)

        If oHyDrawConnLineCol.Count > 0 Then
            UpdateAllConectionInEnvelope(oHyDrawConnLineCol, EnvelopeLine, oConnPro, oConnLineData, oUtil)
        End If

        oConnLineData.Dispose()

    End Sub


#End Region


End Class
