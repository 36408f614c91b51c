' Prepares the cavity browser for export to MD Tools and keeps manifold settings as XML inside the
' drawing. Reading goes ReadManifoldProperties, then ReadDictionary, then GetStrFromBuffer and
' ByteArrayToStr. The text comes from an Xrecord in the extension dictionary of the named objects
' dictionary, and PopulateManifoldProperties parses it into objManifoldHI and the form controls.
' SaveManifoldProperies writes the other way: GetBufferFromString splits ASCII bytes into binary
' chunks, and AddToExtDictionary with RegisterXDataApp stores them. PopulateExportToMDTools loads
' settings and reads the drawing before it validates, tags components and ports with IsFootPrint
' from the cavity library, and fills the form.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports RenneRo.ResManager
Imports SelsaRen
Imports PublicFunctions
Imports System.Text
Imports System.Xml.XPath
Imports VESTDrawEntities
Imports VESTDatabaseutility.Converter
Imports VESTDatabaseutility
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class CavityBrowser
    Inherits System.Windows.Forms.UserControl

    'Added on 11/7/2013

    'Added to support MD Tools

    Private Function ISvalidMDToolsPath() As Boolean

        ' The result is False only when the MD Tools library is available, file-based (not SQL)
        ' and the .mdb for the current unit is missing. The unit is compared case-insensitively,
        ' so "INCH" selects the inch file and any other unit selects the millimetre file. When the
        ' library is not available at all, the result is True.
        ISvalidMDToolsPath = False
        If IsMDToolsLibAvail = True Then
            If Not UseMDToolsSQLDB Then
                If objManifoldHI.LengthUnit.ToLowerInvariant = "Inch".ToLowerInvariant Then
                    If Not System.IO.File.Exists(MDToolsLibraryPath & "\" & "InchVESTMDToolsLibrary.mdb") Then
                        Return False
                    End If
                Else
                    If Not System.IO.File.Exists(MDToolsLibraryPath & "\" & "MMVESTMDToolsLibrary.mdb") Then
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' The order matters: material and manifold properties are loaded and the drawing is read
    ''' before any check runs, because the checks use objManifoldHI, hydSysComp and hydSysPort.
    ''' Every early False first hides the status message so the status display does not stay open.
    ''' </summary>
    Private Function PopulateExportToMDTools() As Boolean

        PopulateMaterial()
        PopulateManifoldProperties()
        ReadDrawing()

        If objManifoldHI.NumberOfCavities = 0 Then
            PublicFunctions.mStatus.HideStausMessage()
            MsgBox(resManager.GetString("ThereIsNoValidComponentOrPortInTheSchematic"), MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
            Return False
        End If

        ' Both checks run before either is reported, so one message box can show both texts.
        Dim SameItemIDCheck As String = ChkForSameItemID()
        Dim NetListcheck As String = ChkNetList()

        ' The export stops here only when the net-list check returns text. If the same-item-ID
        ' check also returned text, the two are joined with a newline. A same-item-ID text on its
        ' own does not stop the export at this point.
        If SameItemIDCheck <> String.Empty Then

            If NetListcheck <> String.Empty Then
                SameItemIDCheck = SameItemIDCheck + Environment.NewLine + NetListcheck
                PublicFunctions.mStatus.HideStausMessage()
                MsgBox(SameItemIDCheck, MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
                Return False
            End If
        Else
            If NetListcheck <> String.Empty Then
                SameItemIDCheck = NetListcheck
                PublicFunctions.mStatus.HideStausMessage()
                MsgBox(SameItemIDCheck, MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
                Return False
            End If
        End If
        ' Footprint tagging needs the cavity library, so it is skipped when the library is not
        ' available.
        If IsMDToolsLibAvail = True Then
            If SetIsFootprintByCavityForComponentsAndPorts() = False Then
                PublicFunctions.mStatus.HideStausMessage()
                Return False
            End If
        End If

        If Not PopulateIsRoutableInCavitiesDetailsTable() Then
            PublicFunctions.mStatus.HideStausMessage()
            Return False
        End If

        PopulateForm()
        Return True
    End Function


    Private Sub PopulateForm()
        ' Setting LWDISPLAY to 1 turns on lineweight display in AutoCAD before the browser is
        ' shown.
        acApp.SetSystemVariable("LWDISPLAY", 1)

        'Storing the blank material in form
        If Not (objManifoldHI.BlockMaterial Is Nothing) Then
            ' The material loaded from the stored settings is shown only when one was set, so the
            ' combo text is otherwise kept.
            BlankSizeComb.Text = objManifoldHI.BlockMaterial
        End If
        PopulatePreferaedFace()

        ' The tab controls are shown before the browser is populated, and the browser is refreshed
        ' for inserted cavities last.
        ShowHideHyDrawSTabControls(True)

        showCavityInfoControlHI()

        PopulateCavityBrowserAndFormHI(False)

        UpdateBrowserforInsertedCavityHI()

    End Sub

    ''' <summary>
    ''' Adds an IsFootPrint property, taken from the cavity library, to every component and port
    ''' that lacks one. Any failure shows a message and returns False, which stops the export in
    ''' PopulateExportToMDTools.
    ''' </summary>
    Private Function SetIsFootprintByCavityForComponentsAndPorts() As Boolean
        Dim oCavLib As VESTDatabaseutility.CavityLibrary = Nothing
        Try
            ' A missing library file and any other open error give the same localized message and
            ' both return False.
            oCavLib = New VESTDatabaseutility.CavityLibrary(MDToolsLibraryPath, objManifoldHI.LengthUnit, UseMDToolsSQLDB, UseSQlParam)
        Catch oFileNotFoundException As System.IO.FileNotFoundException
            MsgBox(resManager.GetString("MdtoolsCavityLibraryCouldNotBeOpenedPleaseCheckTheLibraryExistsAtSpecifiedLibraryPath"), MsgBoxStyle.OkOnly, msgboxCaption)
            oCavLib = Nothing
            Return False
        Catch ex As Exception
            MsgBox(resManager.GetString("MdtoolsCavityLibraryCouldNotBeOpenedPleaseCheckTheLibraryExistsAtSpecifiedLibraryPath"), MsgBoxStyle.OkOnly, msgboxCaption)
            oCavLib = Nothing
            Return False
        End Try

        ' Each distinct cavity name is looked up only once. After the lookup, the value is copied
        ' to later components with the same cavity, so the outer loop skips them through
        ' PropertyExists. For example, with components A, B and C on cavities X, Y and X, A
        ' queries X and tags A and C, B queries Y, and C is skipped.
        For COMPCount As Integer = 0 To hydSysComp.Count - 1
            If Not hydSysComp(COMPCount).InternalProperties.PropertyExists("IsFootPrint") Then

                Dim CCavity As String = CStr(hydSysComp(COMPCount).ModelData.Item("CavityName").Value)
                Dim IsFootPrintProp As New HyDrawSystem.PropertySpec
                IsFootPrintProp.InternalName = "IsFootPrint"
                IsFootPrintProp.Name = "Is FootPrint"
                IsFootPrintProp.Displayable = True
                Try
                    ' A component with an empty cavity name is marked False without a lookup.
                    If CCavity <> String.Empty Then
                        IsFootPrintProp.Value = CStr(oCavLib.IsFootPrint(CCavity))
                    Else
                        IsFootPrintProp.Value = CStr(False)
                    End If
                Catch ex As Exception
                    ' On a lookup error, only the exception type name is shown, and the connection
                    ' is closed before returning False.
                    MsgBox(ex.GetType.ToString, MsgBoxStyle.OkOnly, msgboxCaption)
                    oCavLib.CloseConn()
                    Return False
                End Try

                hydSysComp(COMPCount).InternalProperties.AddProperty(IsFootPrintProp)
                For CompCount_i As Integer = COMPCount To hydSysComp.Count - 1
                    ' The inner loop starts at the current index, so only this item and later
                    ' items are compared with the cavity name.
                    If hydSysComp(CompCount_i).ModelData.Item("CavityName").Value = CCavity Then
                        Dim CCavProp As New HyDrawSystem.PropertySpec
                        CCavProp.InternalName = "IsFootPrint"
                        CCavProp.Name = "Is FootPrint"
                        CCavProp.Displayable = True
                        CCavProp.Value = IsFootPrintProp.Value
                        hydSysComp(CompCount_i).InternalProperties.AddProperty(CCavProp)
                        CCavProp = Nothing
                    End If
                Next
                IsFootPrintProp = Nothing
            End If
        Next
        For PORTCount As Integer = 0 To hydSysPort.Count - 1
            If Not hydSysPort(PORTCount).InternalProperties.PropertyExists("IsFootPrint") Then

                Dim CCavity As String = CStr(hydSysPort(PORTCount).ModelData.Item("CavityName").Value)
                Dim IsFootPrintProp As New HyDrawSystem.PropertySpec
                IsFootPrintProp.InternalName = "IsFootPrint"
                IsFootPrintProp.Name = "Is FootPrint"
                IsFootPrintProp.Displayable = True
                Try
                    ' Unlike components, ports are looked up even when their cavity name is empty.
                    IsFootPrintProp.Value = CStr(oCavLib.IsFootPrint(CCavity))
                Catch ex As Exception
                    MsgBox(ex.GetType.ToString, MsgBoxStyle.OkOnly, msgboxCaption)
                    oCavLib.CloseConn()
                    Return False
                End Try

                hydSysPort(PORTCount).InternalProperties.AddProperty(IsFootPrintProp)
                For PortCount_i As Integer = PORTCount To hydSysPort.Count - 1
                    If hydSysPort(PortCount_i).ModelData.Item("CavityName").Value = CCavity Then
                        Dim CCavityProp As New HyDrawSystem.PropertySpec
                        CCavityProp.InternalName = "IsFootPrint"
                        CCavityProp.Name = "Is FootPrint"
                        CCavityProp.Displayable = True
                        CCavityProp.Value = IsFootPrintProp.Value
                        hydSysPort(PortCount_i).InternalProperties.AddProperty(CCavityProp)
                        CCavityProp = Nothing
                    End If
                Next
                IsFootPrintProp = Nothing
            End If
        Next

        ' On the success path the library connection is closed here, after both loops.
        If Not oCavLib Is Nothing Then
            oCavLib.CloseConn()
            oCavLib = Nothing
        End If

        Return True

    End Function


    Private Sub AddColumnsToCavitiesDetailsTable()
        '' Create a  output table 
        CavitiesDetailsTable = New Data.DataTable()
        CavitiesDetailsTable.TableName = "CavitiesDetailsTable"
        CavitiesDetailsTable.Columns.Add("CavityName")
        CavitiesDetailsTable.Columns.Add("IsRoutable")
        CavitiesDetailsTable.Columns.Add("CavityType")

    End Sub

    Private Sub PopulatePreferaedFace()
        ' The list is cleared first so repeated calls do not duplicate entries. It gets seven
        ' localized face names with "All" first, and it stays hidden until shown elsewhere.
        oFaceListBox.Items.Clear()

        oFaceListBox.Items.Add(resManager.GetString("All"))
        oFaceListBox.Items.Add(resManager.GetString("Front"))
        oFaceListBox.Items.Add(resManager.GetString("Top"))
        oFaceListBox.Items.Add(resManager.GetString("Bottom"))
        oFaceListBox.Items.Add(resManager.GetString("LeftMDTools"))
        oFaceListBox.Items.Add(resManager.GetString("RightMDTools"))
        oFaceListBox.Items.Add(resManager.GetString("BackMDTools"))
        oFaceListBox.Visible = False

    End Sub
    Private Sub UpdateFaceSelectText()
        ' Checked faces are joined with commas. For example, checking Front and Top gives
        ' "Front,Top". With nothing checked the text is empty. The joined text becomes the single
        ' item of PreferaedFace.
        StrFaceSelect = String.Empty
        For Each item As Object In oFaceListBox.CheckedItems
            If StrFaceSelect = "" Then
                StrFaceSelect = StrFaceSelect + item.ToString
            Else
                StrFaceSelect = StrFaceSelect + "," + item.ToString
            End If
        Next
        PreferaedFace.Items.Clear()
        PreferaedFace.Items.Add(StrFaceSelect)

    End Sub

    Private Function ReadManifoldProperties() As String

        Dim strRet As String = String.Empty

        ' The transaction only reads. Any exception, such as a missing Xrecord entry, aborts it
        ' and leaves the result empty. Callers treat an empty result as "no stored settings".
        Using myT As Transaction = acDoc.TransactionManager.StartTransaction
            Try
                Dim NoDictID As ObjectId
                Dim myNOD As DBDictionary
                myNOD = acDoc.Database.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
                ' The settings are kept in the extension dictionary of the named objects
                ' dictionary, not in the dictionary itself.
                NoDictID = myNOD.ExtensionDictionary 'Extended dictionary object id

                If (NoDictID.IsNull = False) Then
                    Dim ExtDict As DBDictionary
                    ExtDict = NoDictID.GetObject(OpenMode.ForRead)
                    ' The Xrecord is looked up by the same application name that
                    ' SaveManifoldProperies uses, so both sides must use the same
                    ' QMUserDataAppName.
                    strRet = ReadDictionary(ExtDict, QMUserDataAppName)
                End If
                myT.Commit()

            Catch ex As Exception
                myT.Abort()
            End Try
        End Using

        Return strRet

    End Function

    Private Function ReadDictionary(ByVal DictionaryIn As DBDictionary, ByVal XRecordName As String) As String

        Dim myString As String = String.Empty

        ' GetAt throws when the name is not in the dictionary, and ReadManifoldProperties catches
        ' that.
        Dim myXrecord As Xrecord = DictionaryIn.GetAt(XRecordName).GetObject(OpenMode.ForRead)

        myString = GetStrFromBuffer(myXrecord.Data)

        Return myString

    End Function
    Private Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String
        'Loop through and read data
        If myResBuffer Is Nothing Then Return String.Empty

        Dim strRet As String = String.Empty
        Dim Tv As TypedValue
        ' Only binary chunks are joined, in stored order. This skips the
        ' registered-application-name entry that GetBufferFromString puts first.
        For Each Tv In myResBuffer
            If Tv.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                strRet = strRet & ByteArrayToStr(Tv.Value)
            End If
        Next


        'Clean up string by removing white space if any in the beginning
        Try
            ' ASCIIEncoding decodes each byte above 127 as "?". Three such leading bytes therefore
            ' show up as "???", and they are removed so the text can load as XML. Text that
            ' already starts with "<?" is kept as is.
            If Not strRet.StartsWith("<?") Then
                If strRet.StartsWith("???") Then
                    strRet = strRet.Remove(0, 3)
                End If
            End If
        Catch ex As Exception

        End Try

        Return strRet

    End Function
    Private Function ByteArrayToStr(ByVal dBytes As Byte()) As String
        Dim strRet As String
        Dim enc As System.Text.ASCIIEncoding
        enc = New System.Text.ASCIIEncoding()
        ' ASCII decoding is used to match GetBufferFromString, so characters outside ASCII do not
        ' survive a save and load.
        strRet = enc.GetString(dBytes)
        Return strRet
    End Function
    Private Sub SaveManifoldProperies(ByVal UserData As String)

        'Turn the Xdata into string and set up the resultbuffer
        Dim newRb As ResultBuffer

        newRb = GetBufferFromString(UserData, QMUserDataAppName)
        ' Writing to the drawing from this control needs a document lock. The lock is released
        ' after the Xrecord is written.
        Dim docLock As DocumentLock = acDoc.LockDocument()
        AddToExtDictionary(acDoc.Database.NamedObjectsDictionaryId, QMUserDataAppName, newRb)
        docLock.Dispose()

    End Sub

    Private Function GetBufferFromString(ByVal xmlStr As String, ByVal AppName As String) As ResultBuffer

        Dim newRb As New ResultBuffer()
        Dim iSLen As New Integer
        Dim iCounter As New Integer
        Dim OutputArray() As Byte

        With newRb
            ' The application name goes first. GetStrFromBuffer ignores it when reading back.
            .Add(New TypedValue(CType(DxfCode.ExtendedDataRegAppName, Integer), AppName))


            Dim objEnc As New System.Text.ASCIIEncoding()
            Dim bytes(126) As Byte
            iCounter = 0
            OutputArray = objEnc.GetBytes(xmlStr)
            ' "/" is floating division here, and the bound is rounded to an Integer. Each pass
            ' copies one chunk of at most 127 bytes, and a rounded-up extra pass finds nothing
            ' left to copy. For example, 300 bytes gives 299/127 ≈ 2.35, rounded to 2, so three
            ' passes write 127, 127 and 46 bytes. An empty string gives one pass that writes
            ' nothing, so only the application name is stored.
            For i As Integer = 0 To (OutputArray.Length - 1) / 127


                ' The strict less-than sends the last chunk, even a full 127 bytes, to the branch
                ' below. That branch sizes the array to exactly the bytes that remain.
                If (iCounter < (OutputArray.Length - 127)) Then
                    Array.Copy(OutputArray, iCounter, bytes, 0, 127)
                    .Add(New TypedValue(CType(DxfCode.ExtendedDataBinaryChunk, Integer), bytes))
                    iCounter += 127
                ElseIf iCounter < OutputArray.Length Then
                    iSLen = OutputArray.Length - iCounter
                    ' Reallocating keeps the final chunk from carrying leftover bytes from the
                    ' previous full chunk.
                    ReDim bytes(iSLen - 1)
                    Array.Copy(OutputArray, iCounter, bytes, 0, iSLen)
                    .Add(New TypedValue(CType(DxfCode.ExtendedDataBinaryChunk, Integer), bytes))
                    iCounter += 127
                End If
            Next
        End With

        Return newRb
    End Function

    Private Sub AddToExtDictionary(ByVal EntityID As ObjectId, ByVal AppXDataName As String, ByVal DataToStore As ResultBuffer)
        'Start add to dictionary transaction to register XDATA app
        ' and attach Xrecord to extension dictionary
        Using myT As Transaction = EntityID.Database.TransactionManager.StartTransaction

            Try
                'Register new xdata app and create Xrecord for objectid
                RegisterXDataApp(acDoc, myT, AppXDataName)

                'Open object for read and replace/add dictionary
                Dim tmpObj As DBObject = myT.GetObject(EntityID, OpenMode.ForRead)

                ' An object can lack an extension dictionary. In that case one is created, with
                ' the object briefly opened for write.
                If tmpObj.ExtensionDictionary.IsNull Then
                    tmpObj.UpgradeOpen()
                    tmpObj.CreateExtensionDictionary()
                    tmpObj.DowngradeOpen()
                End If

                Dim MainDict As DBDictionary = myT.GetObject(tmpObj.ExtensionDictionary, OpenMode.ForRead)

                'Check for existing extension dictionary 
                'and replace existing data else create new xrecord
                Dim myXRec As Xrecord
                Try
                    ' GetAt throws when there is no Xrecord under this name yet. The Catch then
                    ' creates the Xrecord instead of replacing its data.
                    myXRec = myT.GetObject(MainDict.GetAt(AppXDataName), OpenMode.ForRead)
                    myXRec.UpgradeOpen()
                    myXRec.Data = DataToStore
                    myXRec.DowngradeOpen()
                Catch
                    myXRec = New Xrecord
                    myXRec.Data = DataToStore
                    MainDict.UpgradeOpen()
                    MainDict.SetAt(AppXDataName, myXRec)
                    MainDict.DowngradeOpen()
                    ' The new Xrecord is added to the dictionary first and then registered with
                    ' the transaction, so it is committed with the transaction.
                    myT.AddNewlyCreatedDBObject(myXRec, True)
                End Try

                myT.Commit()

            Catch ex As Exception
                ' Failures are not reported. The transaction is aborted and the drawing keeps its
                ' previous data.
                myT.Abort()
            End Try
        End Using


    End Sub


    Private Sub RegisterXDataApp(ByVal acDocument As Document, ByVal oTrans As Transaction, ByVal AppName As String)
        ' Open the RegAppTable and add a new record
        ' if the name doesn't exist 

        Dim acRegAppTbl As RegAppTable = acDocument.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
        If Not acRegAppTbl.Has(AppName) Then
            Dim acRegAppTblRec As New RegAppTableRecord
            acRegAppTblRec.Name = AppName
            acRegAppTbl.Add(acRegAppTblRec)
            oTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
        End If

    End Sub

    Public Function PopulateManifoldProperties() As Boolean
        '' This function will populate Manifold properties based on XData
        Dim ListVal As String = ReadManifoldProperties()



        ' With no stored settings, the XML parsing is skipped, but the pressure default below
        ' still runs.
        If ListVal.Trim <> String.Empty Then
            Dim xmlDoc As New System.Xml.XmlDocument
            Dim xmlNode As System.Xml.XmlNode
            Dim xmlNode_Face_Properties As System.Xml.XmlNode
            ' Clearing the resolver stops the XML load from fetching external resources.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(ListVal)
            If xmlDoc.ChildNodes.Count > 0 Then
                xmlNode = xmlDoc.ChildNodes.Item(0)
                If xmlNode.Attributes.Count > 0 Then
                    ' These six attributes must exist, because a missing one makes GetNamedItem
                    ' return Nothing and the read fails. Only ManifoldPressure below is optional.
                    objManifoldHI.BlockMaterial = xmlNode.Attributes.GetNamedItem("Manifold_Material").InnerText
                    objManifoldHI.MountingFace = xmlNode.Attributes.GetNamedItem("Mounting_Face").InnerText
                    objManifoldHI.SlendernessRatio = xmlNode.Attributes.GetNamedItem("Slenderness_Ratio").InnerText
                    objManifoldHI.XDrillLibraryName = xmlNode.Attributes.GetNamedItem("XDrill_Standard_To_Use").InnerText
                    objManifoldHI.MaterialXSectionListName = xmlNode.Attributes.GetNamedItem("Blank_Sizes_To_Use").InnerText
                    objManifoldHI.DrillDiaListName = xmlNode.Attributes.GetNamedItem("Drill_Sizes_To_Use").InnerText
                    Try
                        TxtManifoldPressure.Text = xmlNode.Attributes.GetNamedItem("ManifoldPressure").InnerText
                    Catch ex As Exception

                    End Try

                End If

                Dim xmlNode_MountingHole As System.Xml.XmlNode
                xmlNode_MountingHole = xmlNode.SelectSingleNode("Mounting_Hole")
                Dim Is_Through As String = ""

                If xmlNode_MountingHole.Attributes.Count > 0 Then
                    Try


                        Is_Through = xmlNode_MountingHole.Attributes.GetNamedItem("is_Through").InnerText
                        ' Code 0 means no mounting hole, 1 means a through hole and 2 means a
                        ' threaded hole. Any other value leaves the radio buttons unchanged. A
                        ' read or conversion error resets the hole to none with zero holes.
                        If Is_Through = "0" Then
                            NoneRdioBtn.Checked = True
                            MountingHole.IsThrough = False
                        ElseIf Is_Through = "1" Then
                            MountingHole.IsThrough = True
                            thruRdBtn.Checked = True
                        ElseIf Is_Through = "2" Then
                            ThrdedRdBtn.Checked = True
                            MountingHole.IsThrough = False
                        End If
                        MountingHole.NoOfHoles = CType(xmlNode_MountingHole.Attributes.GetNamedItem("No_Of_Holes").InnerText, Short)

                    Catch ex As Exception
                        NoneRdioBtn.Checked = True
                        MountingHole.IsThrough = False
                        MountingHole.NoOfHoles = 0
                    End Try
                    addcavityToMountingHole()
                    If Not xmlNode_MountingHole.Attributes.GetNamedItem("CavityName") Is Nothing Then
                        ' The stored cavity name is applied only when there is at least one hole
                        ' and a cavity object was attached.
                        If MountingHole.NoOfHoles > 0 And Not MountingHole.CCavity Is Nothing Then
                            MountingHole.CCavity.CavityName = xmlNode_MountingHole.Attributes.GetNamedItem("CavityName").InnerText
                        End If
                    End If
                    ' Existing holes are removed first, so the manifold keeps a single
                    ' MountingHole entry after each load.
                    If objManifoldHI.NoOfMountingHoles >= 1 Then

                        objManifoldHI.RemoveAllMountingHoles()
                        objManifoldHI.AddMountingHoles(MountingHole)
                    Else
                        objManifoldHI.AddMountingHoles(MountingHole)
                    End If

                End If

                xmlNode_Face_Properties = xmlNode.SelectSingleNode("Face_Properties")

                If xmlNode_Face_Properties.ChildNodes.Count > 0 Then
                    Dim xmlNode_Face_Property As System.Xml.XmlNode
                    Dim Face_Index As String
                    Dim Is_Free_Of_Ports As Boolean
                    Dim Is_Free_Of_Valves As Boolean
                    For Each xmlNode_Face_Property In xmlNode_Face_Properties.ChildNodes
                        If xmlNode_Face_Property.Attributes.Count > 0 Then
                            Face_Index = xmlNode_Face_Property.Attributes.GetNamedItem("Face_Index").InnerText
                            ' The attribute text is converted implicitly to Boolean, so it has to
                            ' read "True" or "False". The face index is converted to Integer for
                            ' the setter.
                            Is_Free_Of_Ports = xmlNode_Face_Property.Attributes.GetNamedItem("Is_Free_Of_Ports").InnerText
                            Try
                                ' A rejected face setting is shown to the user, and the loop goes
                                ' on with the next face.
                                objManifoldHI.SetIsFaceFreeOfPorts(CInt(Face_Index), Is_Free_Of_Ports)
                            Catch ex As Exception
                                MsgBox(ex.Message, MsgBoxStyle.OkOnly, msgboxCaption)
                            End Try

                            Is_Free_Of_Valves = xmlNode_Face_Property.Attributes.GetNamedItem("Is_Free_Of_Valves").InnerText
                            Try
                                objManifoldHI.SetIsFaceFreeOfValves(CInt(Face_Index), Is_Free_Of_Valves)
                            Catch ex As Exception
                                MsgBox(ex.Message, MsgBoxStyle.OkOnly, msgboxCaption)
                            End Try

                        End If
                    Next
                End If

            End If
        End If

        'Blank pressure
        Dim ManifoldPressure As Double = 0.0
        ' The highest pressure over all nets is used, and nets with no pressure or a blank
        ' pressure are skipped. For example, nets with "150", "" and "210" give 210.
        For Each objNet As NetList In NetLists
            If Not objNet.NetPressure Is Nothing Then
                If Not objNet.NetPressure.Trim() = "" Then
                    If ManifoldPressure < CDbl(objNet.NetPressure) Then
                        ManifoldPressure = objNet.NetPressure
                    End If
                End If
            End If
        Next
        ' The computed value is used only when no stored pressure was loaded, meaning the box is
        ' empty or "0".
        If TxtManifoldPressure.Text = "" Or TxtManifoldPressure.Text = "0" Then
            TxtManifoldPressure.Text = ManifoldPressure
        End If

    End Function


    Private Sub AddStampingText()
        ''Add stamping text to manifold
        Dim Ctr As Integer

        ' The emboss text collection is 1-based, so the loop runs from 1 to Count inclusive.
        For Ctr = 1 To EmbossTextCollHI.Count()
            objManifoldHI.AddEmbossText(CType(EmbossTextCollHI.Item(Ctr), VESTManifoldObject.EmbossText))
        Next Ctr


    End Sub
    'function that checks all the EmbossText against an input text.
    Private Function IsStampingTextExist(ByVal oText As String) As Boolean
        Dim i As Integer

        ' Emboss texts are indexed from 1, and the comparison ignores case, so "abc" matches an
        ' existing "ABC".
        For i = 1 To objManifoldHI.NumberOfEmbossText
            If objManifoldHI.GetEmbossText(i).Text.ToUpperInvariant = oText.ToUpperInvariant Then
                Return True
            End If
        Next i
        Return False
    End Function
End Class
