' Reads the ERP workbook named by the settings and copies its columns into the model data of the
' drawing's symbols. The configuration file is found in the workbook's folder and deserialized.
' The data sheet is then read into a DataTable, and each symbol's key value is looked up in the
' configured key column. Matched symbols get the mapped columns written into their model data and
' displayed texts, all within one transaction. The hydraulic system is refreshed only after that
' commit. Keys with no row are gathered into a single message at the end.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_InsertSymbol

Namespace Global.HyDrawCAD_ERPInterface

    ''' <summary>
    ''' Update from Excel: the model data of the drawing's symbols from the ERP workbook that the
    ''' settings name (ERPPath). The ERP's configuration file beside the workbook,
    ''' ERPServiceConfiguration.xml (an ERPPropertiesList), names the data sheet, the column of the
    ''' model codes or part numbers, and the property that each column fills; the settings say whether
    ''' a symbol is found by its model code or by its part number.
    ''' </summary>
    Public Class clsERPInterface

        Private oResManager As New RenneRo.ResManager

        Public Sub RefreshERPproperties()
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            ' The command entry stops quietly when no drawing is active, and before any file is
            ' touched when the license check fails.
            If acDoc Is Nothing Then Exit Sub
            If Not CheckLicense(acDoc) Then Exit Sub
            RefreshERPproperties(acDoc)
        End Sub

        ''' <summary>
        ''' Fills the properties of each symbol whose model code (or part number) has a row in the
        ''' sheet, and shows them where the symbol displays them. Returns the symbols updated.
        ''' </summary>
        Public Function RefreshERPproperties(ByVal acDoc As Document) As ObjectIdCollection
            Dim Updated As New ObjectIdCollection
            Dim oUtility As New HyDrawCAD2021_Utility.CUtility
            Dim ERPPath As String = oUtility.ERPPath
            If ERPPath Is Nothing OrElse ERPPath.Trim = "" Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("ErpPathIsNotDefined"))
                Return Updated
            End If
            ' Keeps everything up to and including the last slash or backslash, so
            ' ...\ERP\parts.xlsx looks for ...\ERP\ERPServiceConfiguration.xml. If the path has no
            ' separator, LastIndexOfAny gives -1, Substring(0, 0) is empty, and the bare file name
            ' is used.
            Dim ConfigFile As String = ERPPath.Substring(0, ERPPath.LastIndexOfAny({"\"c, "/"c}) + 1) & "ERPServiceConfiguration.xml"
            If Not IO.File.Exists(ERPPath) OrElse Not IO.File.Exists(ConfigFile) Then
                ' The workbook is checked first, so the message names the workbook when it is
                ' missing and the configuration file otherwise.
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("ConfigurationFileNotFound") & ": " & If(IO.File.Exists(ERPPath), ConfigFile, ERPPath))
                Return Updated
            End If
            Dim oConfig As HyDrawCAD_Settings.ERPPropertiesList
            Using oReader As New IO.StreamReader(ConfigFile)
                ' XmlSerializer throws on a file that is not a valid ERPPropertiesList, and that
                ' exception is not caught here.
                oConfig = CType(New Xml.Serialization.XmlSerializer(GetType(HyDrawCAD_Settings.ERPPropertiesList)).Deserialize(oReader), HyDrawCAD_Settings.ERPPropertiesList)
            End Using

            acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("FetchingDataFromERP"))
            Dim dtERP As DataTable
            Using oERPData As New HyDrawCAD_DataInterface.ERPInterfaceData(ERPPath)
                ' The sheet name is put in brackets with a trailing $, which is how a worksheet is
                ' named in an Excel SQL query; every column is read.
                dtERP = oERPData.ReadExcel("SELECT * FROM [" & oConfig.DataSheetName & "$]")
            End Using
            ' When nothing could be read, an empty collection is returned without a message.
            If dtERP Is Nothing Then Return Updated
            If Not dtERP.Columns.Contains(oConfig.ModelCodeOrPartNoColumn) Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("ModelCodeMustBeThereInTheDataToUpdateExistingModels"))
                Return Updated
            End If

            Dim KeyName As String = If(oUtility.ERPSearchUsingModelCode, "ModelCode", "PartNumber")
            Dim NotFound As New List(Of String)
            Dim oSymbolProperty As New SymbolProperty(acDoc)
            Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                ' One write transaction covers every symbol, so an exception before Commit
                ' discards all the changes together.
                For Each SymbolID As ObjectId In HyDrawCAD_CommonFunction.CCommand.SelectAllSymbols(acDoc, True, False, False, False)
                    Dim oSymbol As Entity = acTrans.GetObject(SymbolID, OpenMode.ForWrite)
                    Dim oModelData As HyDrawSystem.Properties = oSymbolProperty.ReadSymbolProperties(oSymbol, "ModelData")
                    Dim oKey As HyDrawSystem.PropertySpec = oModelData.GetPropertyByInternalName(KeyName)
                    ' Symbols with no key, or only blanks in it, are skipped and are not reported
                    ' as not found.
                    If oKey Is Nothing OrElse CStr(oKey.Value).Trim = "" Then Continue For
                    ' Both sides are trimmed and compared without regard to case, so " ab-12 "
                    ' matches "AB-12". When the sheet has duplicate keys, only the first row is
                    ' used.
                    Dim oRow As DataRow = dtERP.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) String.Equals(r(oConfig.ModelCodeOrPartNoColumn).ToString.Trim, CStr(oKey.Value).Trim, StringComparison.OrdinalIgnoreCase))
                    If oRow Is Nothing Then
                        ' A key shared by several unmatched symbols is listed only once.
                        If Not NotFound.Contains(oKey.Value) Then NotFound.Add(oKey.Value)
                        Continue For
                    End If
                    For Each oERPProperty As HyDrawCAD_Settings.ERPProperty In oConfig.ERPProperties
                        ' A configured column that is missing from the sheet is skipped without a
                        ' message.
                        If Not dtERP.Columns.Contains(oERPProperty.ColumnName) Then Continue For
                        Dim oProp As HyDrawSystem.PropertySpec = oModelData.GetPropertyByInternalName(oERPProperty.InternalName)
                        If oProp Is Nothing Then
                            oProp = New HyDrawSystem.PropertySpec(oERPProperty.InternalName, oERPProperty.DisplayName)
                            oModelData.AddProperty(oProp)
                        End If
                        ' An empty cell reads as DBNull, whose ToString is an empty string, so the
                        ' property is cleared rather than skipped.
                        oProp.Value = oRow(oERPProperty.ColumnName).ToString
                        oSymbolProperty.UpdateEntityDisplayText(acTrans, oSymbol, oProp.Name, oProp.InternalName, oProp.Value)
                    Next
                    ' A matched symbol is saved and counted as updated even when none of its
                    ' configured columns were present.
                    oSymbolProperty.SaveSymbolProperties(oSymbol, oModelData, "ModelData")
                    Updated.Add(SymbolID)
                Next
                acTrans.Commit()
            End Using
            If NotFound.Count > 0 Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("FollowingModelsCouldNotBeUpdatedBecause") & " " & oResManager.GetString("NotFound") & ": " & String.Join(", ", NotFound))
            End If
            If Updated.Count > 0 Then
                ' Runs only after the commit, so the system rebuild sees the saved model data.
                HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(Updated, False)
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("SelectedDataUpdatedSuccessfully") & ": " & Updated.Count & vbLf)
            End If
            Return Updated
        End Function

    End Class

End Namespace
