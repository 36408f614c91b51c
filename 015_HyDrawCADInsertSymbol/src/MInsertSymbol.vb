' Holds the shared document field, fixed tag and XData name strings, and helpers used when
' inserting symbols. The unit helpers take the imperial or metric internal unit names of a
' category, chosen by the drawing setting, and turn them into display names. Other helpers rebuild
' a UTF-8 string from binary XData chunks, find or create a layer, and find an attribute
' definition by tag. The last pair shifts an attribute or text so its box center returns to an
' earlier position.
Imports System.Xml.Linq
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports RenneRo.Localization
Imports System.Text
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application 'interface to AutoCAD application
Imports System.Windows.Forms
Imports System.Reflection
Imports HyDraw_UnitConverter
Imports System.Drawing
Imports HyDrawCAD_CommonFunction
Imports ValnoNex
Imports HyDrawCAD_Connections
Imports HyDrawCAD_Settings
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_ObjectManager
Imports HyDrawCAD2021_Utility

Public Module MInsertSymbol
    ''' <summary>
    ''' GetUnit and the CInsertSymbol methods read this field, so it must point at the working
    ''' document before they run.
    ''' </summary>
    Public oDocument As Autodesk.AutoCAD.ApplicationServices.Document
    Public Const CDrawingTempFolder As String = "DrawingTempFolder"
    Public Const strXDataAppName As String = "VESTHyDraw"
    Public Const EnvXdataAppName As String = "VESTHyDrawEnv"
    Public Const strItemIDTag As String = "ITEM#"
    Public Const Sol1ID As String = "Solenoid1ID"
    Public Const Sol2ID As String = "Solenoid2ID"
    Public Const Sol1Function As String = "Solenoid1Function"
    Public Const Sol2Function As String = "Solenoid2Function"
    Public Function PropertyNamePrefixString(IsDesignProperty As Boolean) As String
        Dim strPrefix As String
        If IsDesignProperty Then
            strPrefix = "Prop.HydrawDesignProp_"
        Else
            strPrefix = "Prop.Hydraw_"
        End If

        Return strPrefix
    End Function

    ''' <summary>
    ''' Builds a new HyDrawUnits and reads settings from oDocument on every call, whereas
    ''' GetUnitForInsertSymbol takes both from its caller. A CategoryID of zero or less returns an
    ''' empty string.
    ''' </summary>
    Public Function GetUnit(ByVal CategoryID As Integer, ByVal IsPrimaryUnit As Boolean) As String

        Dim strAlternateUnit As String

        If CategoryID > 0 Then
            Dim oHGData As New HyDrawGenData
            Dim oUnits As New HyDrawUnits(oDocument)
            Dim oCat As HyDrawUnits.UnitCategory = oUnits.Categories.UnitCategory(CategoryID)


            Dim iSettings As Settings = CUtility.ReadData(oDocument)
            Dim strUnit As String = String.Empty
            strAlternateUnit = String.Empty
            Dim strPrimaryUnit As String

            If iSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
                strPrimaryUnit = oCat.PrimaryUnitImperial
                strAlternateUnit = oCat.AlternateUnitImperial
            Else
                strPrimaryUnit = oCat.PrimaryUnitMetric
                strAlternateUnit = oCat.AlternateUnitMetric
            End If

            Dim oHyDrawUnit As New HyDrawUnit

            ' If the primary lookup throws, the primary result stays empty and the alternate
            ' result is still the internal name. If only the alternate lookup throws, the
            ' alternate result is its internal name.
            Try
                strUnit = oCat.UnitByInternalName(strPrimaryUnit).DisplayName
                strAlternateUnit = oCat.UnitByInternalName(strAlternateUnit).DisplayName
            Catch ex As System.Exception
            End Try
            oHyDrawUnit = Nothing


            If IsPrimaryUnit Then
                Return strUnit
            Else
                Return strAlternateUnit
            End If

        Else
            Return String.Empty
        End If

    End Function
    ''' <summary>
    ''' Works like GetUnit and also returns, through InternalName, the internal name of the
    ''' requested unit. When CategoryID is not positive or the category is not found, both the
    ''' result and InternalName are empty.
    ''' </summary>
    Public Function GetUnitForInsertSymbol(ByVal CategoryID As Integer, ByRef InternalName As String, ByVal IsPrimaryUnit As Boolean, ByVal oUtilitySetting As Settings, ByVal oHyDrawUnits As HyDrawUnits) As String
        Dim strAlternateUnit As String
        If CategoryID > 0 Then
            Dim oCat As HyDrawUnits.UnitCategory = oHyDrawUnits.Categories.UnitCategory(CategoryID)
            If Not oCat Is Nothing Then
                Dim strUnit As String = String.Empty
                strAlternateUnit = String.Empty
                Dim strPrimaryUnit As String

                If oUtilitySetting.DrawingUnit = Settings.EnumUnitType.kImperial Then
                    strPrimaryUnit = oCat.PrimaryUnitImperial
                    strAlternateUnit = oCat.AlternateUnitImperial
                Else
                    strPrimaryUnit = oCat.PrimaryUnitMetric
                    strAlternateUnit = oCat.AlternateUnitMetric
                End If

                Try
                    strUnit = oCat.UnitByInternalName(strPrimaryUnit).DisplayName
                    strAlternateUnit = oCat.UnitByInternalName(strAlternateUnit).DisplayName
                Catch ex As System.Exception
                End Try
                If IsPrimaryUnit Then
                    InternalName = strPrimaryUnit
                    Return strUnit
                Else
                    ' The internal name is read again from the category because by this point
                    ' strAlternateUnit may already hold the display name.
                    InternalName = If(oUtilitySetting.DrawingUnit = Settings.EnumUnitType.kImperial, oCat.AlternateUnitImperial, oCat.AlternateUnitMetric)
                    Return strAlternateUnit
                End If
            End If
        End If
        InternalName = String.Empty
        Return String.Empty
    End Function

#Region "GetStringFromResultBuffer"
    ''' <summary>
    ''' Joins the binary-chunk values in buffer order into one byte array, skips other entry types
    ''' and decodes the result as UTF-8. Example: chunks of 3 and 2 bytes fill indexes 0-2 and 3-4,
    ''' giving 5 bytes. A Nothing buffer, or one with no binary chunks, returns an empty string.
    ''' </summary>
    Public Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String
        If myResBuffer Is Nothing Then
            Return String.Empty
        End If
        Dim myTv As TypedValue
        Dim tmpInt As Integer = 1
        Dim myStartIndex As Integer
        Dim myEndIndex As Integer
        Dim myStrToArray As Byte()
        Dim mybyteArray As Byte()
        Dim mystring As String = String.Empty
        For Each myTv In myResBuffer
            Try
                If myTv.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    myStrToArray = myTv.Value
                    ' tmpInt only marks the first chunk, when mybyteArray is still Nothing and has
                    ' no length to append after.
                    If tmpInt = 1 Then
                        myStartIndex = 0
                        tmpInt = 2
                    Else
                        myStartIndex = mybyteArray.Length
                        tmpInt += 1
                    End If
                    myEndIndex = myStartIndex + (myStrToArray.Length() - 1)
                    ReDim Preserve mybyteArray(myEndIndex)
                    myStrToArray.CopyTo(mybyteArray, myStartIndex)
                End If

            Catch ex As System.Exception
            End Try
        Next
        If Not IsNothing(mybyteArray) Then
            mystring = ByteArrayToStr(mybyteArray)
        End If
        Return mystring
    End Function
    ''' <summary>
    ''' A default UTF8Encoding puts a replacement character in place of invalid bytes instead of
    ''' throwing.
    ''' </summary>
    Public Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim UE As UTF8Encoding = New UTF8Encoding()
        Return UE.GetString(dBytes)
    End Function
#End Region

    ''' <summary>
    ''' Example: abc becomes "abc", with the quote characters included in the string.
    ''' </summary>
    Public Function AddDoubleQuote(ByVal Text As String) As String
        Return ControlChars.Quote & Text & ControlChars.Quote
    End Function
    ''' <summary>
    ''' Returns the id of the named layer, creating it in acTrans when absent. Only a newly created
    ''' layer gets a color, and only for the two names checked; an existing layer is returned
    ''' unchanged. The table is opened for read and upgraded to write only when a layer must be
    ''' added.
    ''' </summary>
    Public Function GetLayer(ByVal acDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal acTrans As Transaction, ByVal LayerName As String) As ObjectId
        Dim oLayerTable As LayerTable = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
        If oLayerTable.Has(LayerName) = False Then
            Dim _LayerID As ObjectId
            Dim oLayerTableRecords As New LayerTableRecord

            oLayerTableRecords.Name = LayerName

            If LayerName = "ISO_TEX_POS" Then oLayerTableRecords.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(0, 255, 255)
            If LayerName = "ISO_TEX_DES" Then oLayerTableRecords.Color = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Yellow)


            oLayerTable.UpgradeOpen()

            _LayerID = oLayerTable.Add(oLayerTableRecords) ' create a new layer

            acTrans.AddNewlyCreatedDBObject(oLayerTableRecords, True) 'addnewlycreatedDBobject

            Return _LayerID
        Else
            Dim _LayerID As ObjectId

            _LayerID = oLayerTable(LayerName)

            Return _LayerID
        End If
    End Function

    ''' <summary>
    ''' Walks the block definition's entities and stops at the first attribute definition whose tag
    ''' matches TagName ignoring case, leaving it in atrbDef and returning True. When none matches,
    ''' atrbDef is set to Nothing, so callers must check the result before using it.
    ''' </summary>
    Public Function AtrbDefinitionExist(ByRef atrbDef As AttributeDefinition, ByVal TagName As String, ByVal blkDef As BlockTableRecord, ByVal acTrans As Transaction) As Boolean
        Dim iter As BlockTableRecordEnumerator = blkDef.GetEnumerator

        While iter.MoveNext
            Dim ent As DBObject = acTrans.GetObject(iter.Current, OpenMode.ForRead)

            If TypeOf ent Is AttributeDefinition Then

                atrbDef = ent
                If atrbDef.Tag.ToUpperInvariant = TagName.ToUpperInvariant Then
                    Return True
                End If
            End If
        End While
        atrbDef = Nothing
        Return False
    End Function
    ''' <summary>
    ''' Shifts attref in XY by the vector from the center of ExtentsAfter to the center of
    ''' ExtentsBefore, so a text whose box moved during a reset returns to its earlier center. An
    ''' exception during the move leaves the attribute where it is.
    ''' </summary>
    Public Function GetLocationAfterResetUsedINRotate(ByVal ExtentsBefore As Extents3d, ExtentsAfter As Extents3d, ByVal attref As AttributeReference) As Point3d
        Dim CenterPtBefore As Point3d = New Point3d((ExtentsBefore.MinPoint.X + (ExtentsBefore.MaxPoint.X - ExtentsBefore.MinPoint.X) / 2), (ExtentsBefore.MinPoint.Y + (ExtentsBefore.MaxPoint.Y - ExtentsBefore.MinPoint.Y) / 2), 0)
        Dim CenterPTafter As Point3d = New Point3d((ExtentsAfter.MinPoint.X + (ExtentsAfter.MaxPoint.X - ExtentsAfter.MinPoint.X) / 2), (ExtentsAfter.MinPoint.Y + (ExtentsAfter.MaxPoint.Y - ExtentsAfter.MinPoint.Y) / 2), 0)
        Try
            attref.TransformBy(Matrix3d.Displacement(CenterPTafter.GetVectorTo(CenterPtBefore)))
        Catch ex As System.Exception
        End Try

    End Function

    ''' <summary>
    ''' Same recentering for single-line text. Example: before (0,0)-(2,2) and after (3,0)-(5,2)
    ''' have centers (1,1) and (4,1), so the text moves by (-3,0).
    ''' </summary>
    Public Function GetLocationAfterResetUsedINRotate(ByVal ExtentsBefore As Extents3d, ExtentsAfter As Extents3d, ByVal dtext As DBText) As Point3d
        Dim CenterPtBefore As Point3d = New Point3d((ExtentsBefore.MinPoint.X + (ExtentsBefore.MaxPoint.X - ExtentsBefore.MinPoint.X) / 2), (ExtentsBefore.MinPoint.Y + (ExtentsBefore.MaxPoint.Y - ExtentsBefore.MinPoint.Y) / 2), 0)
        Dim CenterPTafter As Point3d = New Point3d((ExtentsAfter.MinPoint.X + (ExtentsAfter.MaxPoint.X - ExtentsAfter.MinPoint.X) / 2), (ExtentsAfter.MinPoint.Y + (ExtentsAfter.MaxPoint.Y - ExtentsAfter.MinPoint.Y) / 2), 0)
        Try
            dtext.TransformBy(Matrix3d.Displacement(CenterPTafter.GetVectorTo(CenterPtBefore)))
        Catch ex As System.Exception
        End Try

    End Function
End Module
