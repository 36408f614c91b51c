' Lets the user rename solenoid functions in a dialog and stores the list in the active drawing.
' The constructor copies the caller's functions into a private collection keyed by internal name.
' On load, the form adds any functions already saved in the drawing and fills the list box.
' Renames are made through the Modify button. OK pushes changed names into the symbols and then
' writes the list box contents back as XML, split into binary chunks in an Xrecord. The shared
' resource manager must be set before any instance is constructed.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_SolenoidInfo


Partial Public Class UpdateFunctions

#Region "Methods"
    'Localization: Resman - The resource manager that contains all the localized text
    Private Shared resManager As RenneRo.ResManager

    ''' <summary>
    ''' Stores the shared resource manager that the constructor uses to localize the form's controls
    ''' and caption.
    ''' </summary>
    Public Shared Sub SetResourceManager( _
        ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

#End Region

#Region "PublicProperty"

    ''' <summary>
    ''' Returns the working collection itself, so after the dialog closes the caller sees the
    ''' renamed functions.
    ''' </summary>
    Friend ReadOnly Property MasterFuntions() As Collection
        Get
            Return mvarMasterFunctions
        End Get
    End Property

#End Region

    Private Sub ButtCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' A function counts as renamed when its display name, with spaces removed and compared
    ''' case-insensitively, no longer matches its internal name. Only those functions have their
    ''' symbols updated. If saving fails, the error is shown and the dialog stays open without a
    ''' result.
    ''' </summary>
    Private Sub ButtOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtOK.Click
        Dim oDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim blnFunctionUpdated As Boolean = False
        Dim oSolenoidInfo As New SolenoidInfo
        For Each oFunction As SolenoidInfo.SolenoidFunction In mvarMasterFunctions
            If (oFunction.InternalName.ToUpperInvariant <> oFunction.Name.ToUpperInvariant.Replace(" ", String.Empty)) Then

                For Each oSysmbol As Autodesk.AutoCAD.DatabaseServices.Entity In oFunction.Symbols
                    oSolenoidInfo.UpdatFunctionNameInSymbol(oDoc, oSysmbol, oFunction)
                    blnFunctionUpdated = True
                Next
            End If

        Next
        Try
            WriteMasterFunction()
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns True only for a block reference that carries extended data registered under the
    ''' solenoid symbol application name.
    ''' </summary>
    Private Function IsSolenoidSymbol(ByVal OEntity As Autodesk.AutoCAD.DatabaseServices.Entity) As Boolean

        If (TypeOf OEntity Is BlockReference) Then
            Dim rbName As ResultBuffer = OEntity.GetXDataForApplication("HyDraw_SymbolSolenoid")
            If (Not rbName Is Nothing) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' The collection is 1-based. It already holds the constructor's copies, and
    ''' ReadMasterFunctions only appends entries from the drawing whose keys are not yet present.
    ''' </summary>
    Private Sub MasterFunctionList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReadMasterFunctions()
        For funcCtr As Integer = 1 To mvarMasterFunctions.Count
            Dim oFunc As SolenoidInfo.SolenoidFunction = mvarMasterFunctions(funcCtr)
            Me.LbFunctions.Items.Add(oFunc)
        Next
        Me.ButtOK.Enabled = True

    End Sub

    ''' <summary>
    ''' Builds one root element holding a Function element per list box item, with DisplayName and
    ''' InternalName attributes in that order. ReadMasterFunctions later reads those attributes by
    ''' position.
    ''' </summary>
    Private Sub WriteMasterFunction()
        Dim rb As ResultBuffer
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim xmlDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument
        Dim strxmlDoc As String = String.Empty

        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        strxmlDoc = xmlDoc.InnerXml
        strxmlDoc = "<SolenoidFunction>"

        ' Serializes the list box items rather than the collection. The Modify handler keeps the
        ' two in step by reinserting the collection item.
        For Each oFun As SolenoidInfo.SolenoidFunction In Me.LbFunctions.Items
            strxmlDoc = strxmlDoc & "<Function"
            ' Escape turns quotes, ampersands and angle brackets into entities, so names
            ' containing them still produce valid XML.
            strxmlDoc = strxmlDoc & " " & "DisplayName = " & Chr(34) & System.Security.SecurityElement.Escape(oFun.Name) & Chr(34)
            strxmlDoc = strxmlDoc & " " & "InternalName = " & Chr(34) & System.Security.SecurityElement.Escape(oFun.InternalName) & Chr(34)
            strxmlDoc = strxmlDoc & "></" & "Function" & ">"
        Next oFun

        strxmlDoc = strxmlDoc & "</SolenoidFunction>"

        rb = GetBufferFromString(strxmlDoc, "HyDraw_SolenoidInfo")
        xmlDoc = Nothing
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acTrans = acDoc.TransactionManager.StartTransaction
        Try
            ' The document is locked because this runs from a form event, outside a command
            ' context, and the database write needs the lock.
            Using acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                AddToExtDictionary(acTrans, acDoc.Database.NamedObjectsDictionaryId, "HyDraw_SolenoidInfo", rb)
            End Using
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
            Throw
        Finally
            acTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Stores the buffer in an Xrecord under the given key in the named objects dictionary's
    ''' extension dictionary. It replaces the data when the key exists and creates the record
    ''' otherwise.
    ''' </summary>
    Private Sub AddToExtDictionary(ByVal acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                           ByVal NamedObjDictId As ObjectId, ByVal AppXDataName As String, _
                           ByVal DataToStore As ResultBuffer)

        Try

            ' Objects are opened for read and upgraded only around each write, then downgraded
            ' again.
            Dim CurrentDwgDict As DBObject = acTrans.GetObject(NamedObjDictId, OpenMode.ForRead)
            If CurrentDwgDict.ExtensionDictionary.IsNull Then
                CurrentDwgDict.UpgradeOpen()
                CurrentDwgDict.CreateExtensionDictionary()
                CurrentDwgDict.DowngradeOpen()
            End If
            Dim ExtDict As DBDictionary

            ExtDict = acTrans.GetObject(CurrentDwgDict.ExtensionDictionary, OpenMode.ForRead)
            Dim myXrecord As Xrecord
            Dim myXrecordID As ObjectId

            Try
                ' GetAt throws when the key is missing, so the Catch branch below is the path for
                ' creating the record on first save.
                myXrecordID = ExtDict.GetAt(AppXDataName)
                myXrecord = acTrans.GetObject(myXrecordID, OpenMode.ForRead)
                myXrecord.UpgradeOpen()
                myXrecord.Data = DataToStore
                myXrecord.DowngradeOpen()
            Catch
                myXrecord = New Xrecord
                myXrecord.Data = DataToStore
                ExtDict.UpgradeOpen()
                ExtDict.SetAt(AppXDataName, myXrecord)
                ExtDict.DowngradeOpen()
                ' Registers the new Xrecord with the transaction so it is committed or aborted
                ' together with the dictionary change.
                acTrans.AddNewlyCreatedDBObject(myXrecord, True)
            End Try
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Encodes the string as ASCII, so any non-ASCII character becomes a question mark. It returns
    ''' the application name followed by binary chunks of at most 127 bytes each.
    ''' </summary>
    Friend Shared Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As ResultBuffer
        Dim Buffer() As Byte ' The byte array used to extract the bytes from the input string
        Dim CopyToBuffer() As Byte ' The byte array used to extract the bytes from the Buffer variable
        Dim OldPosition As Integer
        Dim resultBuf As New ResultBuffer
        Dim Length As Integer
        Dim Ctr As Integer

        resultBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))
        Dim AsciiStr As New System.Text.ASCIIEncoding
        ReDim Buffer(126)
        OldPosition = 0

        CopyToBuffer = AsciiStr.GetBytes(Str)

        ' For a 300-byte string, CInt(299 / 127) = 2, giving three passes: 127 bytes, 127 bytes,
        ' then the final 46. An empty string gives one pass that adds no chunk.
        For Ctr = 0 To CInt((CopyToBuffer.Length - 1) / 127)
            If OldPosition < CopyToBuffer.Length - 127 Then
                Array.Copy(CopyToBuffer, OldPosition, Buffer, 0, 127)
                resultBuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, Buffer))
                OldPosition = OldPosition + 127
            ElseIf OldPosition < CopyToBuffer.Length Then
                Length = CopyToBuffer.Length - OldPosition
                ReDim Buffer(Length - 1)
                Array.Copy(CopyToBuffer, OldPosition, Buffer, 0, Length)
                resultBuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, Buffer))
                OldPosition = OldPosition + 127
            End If
        Next

        Return resultBuf

    End Function

    ''' <summary>
    ''' Returns Nothing when the key is absent or cannot be read, because the exception is
    ''' swallowed.
    ''' </summary>
    Private Function ReadDictionary(ByVal acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                           ByVal DictionaryIn As DBDictionary, _
                           ByVal XRecordName As String) As ResultBuffer
        Dim Data As ResultBuffer = Nothing
        Dim xrec As Xrecord
        Try
            xrec = DictionaryIn.GetAt(XRecordName).GetObject(OpenMode.ForRead)
            Data = xrec.Data
        Catch ex As System.Exception
            'Do nothing
        End Try
        Return Data
    End Function

    ''' <summary>
    ''' Reads the Xrecord saved by WriteMasterFunction from the named objects dictionary's extension
    ''' dictionary. If anything fails, the buffer is treated as empty and nothing is added.
    ''' </summary>
    Private Sub ReadMasterFunctions()
        Dim rb As ResultBuffer = Nothing
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction

        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim strXmlResultBufferText As String = String.Empty


        acTrans = acDoc.TransactionManager.StartTransaction
        Try

            Dim curDwgBlockTable As DBDictionary = acDoc.Database.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
            Dim NamedObjectDictId As ObjectId = curDwgBlockTable.ExtensionDictionary

            If Not NamedObjectDictId.IsNull Then
                Dim myDictionary As DBDictionary = NamedObjectDictId.GetObject(OpenMode.ForRead)
                rb = ReadDictionary(acTrans, myDictionary, "HyDraw_SolenoidInfo")
            End If
            acTrans.Commit()

        Catch ex As System.Exception
            acTrans.Abort()
            rb = Nothing
        Finally
            acTrans.Dispose()
        End Try

        strXmlResultBufferText = GetStrFromBuffer(rb)
        If (Not strXmlResultBufferText = String.Empty) Then
            Dim xmlDoc As New System.Xml.XmlDocument

            Try
                ' Invalid XML is ignored. The document then has no child nodes, and the loop below
                ' is skipped.
                xmlDoc.LoadXml(strXmlResultBufferText)
            Catch ex As System.Exception

            End Try

            If xmlDoc.ChildNodes.Count > 0 Then
                ' Walks the children of the root element. Attribute 0 is taken as the display name
                ' and attribute 1 as the internal name.
                For funcCtr As Integer = 0 To xmlDoc.ChildNodes.Item(0).ChildNodes.Count - 1
                    Dim oFunc As SolenoidInfo.SolenoidFunction
                    Dim strFuncName As String = xmlDoc.ChildNodes.Item(0).ChildNodes.Item(funcCtr).Attributes(0).InnerText
                    Dim strFunInternalName As String = xmlDoc.ChildNodes.Item(0).ChildNodes.Item(funcCtr).Attributes(1).InnerText
                    oFunc = New SolenoidInfo.SolenoidFunction(strFuncName)
                    oFunc.InternalName = strFunInternalName

                    ' Skips a saved function when its internal name, or its display name without
                    ' spaces, is already a key. This keeps the Add call from failing on a
                    ' duplicate key.
                    If Not mvarMasterFunctions.Contains(oFunc.InternalName) And Not mvarMasterFunctions.Contains(oFunc.Name.Replace(" ", String.Empty)) Then
                        mvarMasterFunctions.Add(oFunc, oFunc.InternalName)
                    End If
                Next funcCtr
            End If
        End If
    End Sub
    Private Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim strReturnValue As String
        Dim AsciiStr As New System.Text.ASCIIEncoding
        strReturnValue = AsciiStr.GetString(dBytes)
        Return strReturnValue
    End Function
    ''' <summary>
    ''' Joins the binary chunks in the order they appear and ignores other entries, such as the
    ''' application name. For example, chunks of 127, 127 and 46 bytes rebuild 300 bytes. With no
    ''' chunks at all, it returns an empty string.
    ''' </summary>
    Private Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String
        Dim sCountArray As Integer
        Dim GoodValue As Integer = 1
        Dim StartValue As Integer
        Dim ByteData() As Byte
        Dim MergedByteData() As Byte
        Dim StrData As String = String.Empty

        If myResBuffer Is Nothing Then
            Return String.Empty
        End If

        For Each oRB As TypedValue In myResBuffer
            Try
                If oRB.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    MergedByteData = oRB.Value

                    ' On the first chunk the array is still unallocated. Later chunks are appended
                    ' at the current array length.
                    If GoodValue = 1 Then
                        StartValue = 0
                        GoodValue = 2
                    Else
                        StartValue = ByteData.Length
                        GoodValue = GoodValue + 1
                    End If
                    sCountArray = StartValue + MergedByteData.Length - 1

                    ReDim Preserve ByteData(sCountArray)
                    MergedByteData.CopyTo(ByteData, StartValue)
                End If
            Catch ex As System.Exception
            End Try
        Next
        If Not IsNothing(ByteData) Then
            StrData = ByteArrayToStr(ByteData)
        End If
        Return StrData
    End Function

    ''' <summary>
    ''' Tag keeps the name as it was when selected, so TextChanged can tell whether the user
    ''' actually edited it.
    ''' </summary>
    Private Sub LbFunctions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LbFunctions.SelectedIndexChanged
        If LbFunctions.SelectedItems.Count > 0 Then
            Me.TxtfuncName.Tag = LbFunctions.Text
            Me.TxtfuncName.Text = CStr(Me.TxtfuncName.Tag)
        Else
            Me.TxtfuncName.Text = String.Empty
            Me.TxtfuncName.Tag = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' The collection item is found through its internal name, which is also its key. Renaming
    ''' leaves the key unchanged.
    ''' </summary>
    Private Sub ButtModifyFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtModifyFunc.Click
        Dim strInternalName As String = Me.LbFunctions.SelectedItem.internalName
        mvarMasterFunctions.Item(strInternalName).name = Me.TxtfuncName.Text.Trim
        Dim selectedindex As Integer = LbFunctions.SelectedIndex
        ' Removing the item and inserting it again at the same index makes the list box redraw the
        ' new display text.
        LbFunctions.Items.RemoveAt(selectedindex)
        LbFunctions.Items.Insert(selectedindex, mvarMasterFunctions.Item(strInternalName))
        Me.TxtfuncName.Text = String.Empty
    End Sub
    Private mvarMasterFunctions As Collection

    ''' <summary>
    ''' Builds new function objects so that renames stay in this form's collection. The symbol
    ''' entities themselves are shared with the caller's objects.
    ''' </summary>
    Public Sub New(ByVal MasterFuntionList As Collection)
        MyBase.New()
        InitializeComponent()

        mvarMasterFunctions = New Collection

        For funcCtr As Integer = 1 To MasterFuntionList.Count
            Dim oFunc As New SolenoidInfo.SolenoidFunction("")
            oFunc.Name = MasterFuntionList.Item(funcCtr).Name
            oFunc.InternalName = MasterFuntionList.Item(funcCtr).InternalName
            For Each oSymbol As Autodesk.AutoCAD.DatabaseServices.Entity In MasterFuntionList.Item(funcCtr).Symbols
                oFunc.AddSymbol(oSymbol)
            Next

            mvarMasterFunctions.Add(oFunc, oFunc.InternalName)
        Next funcCtr

        ' Throws if SetResourceManager has not been called first, because resManager would still
        ' be Nothing.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)


    End Sub

    ''' <summary>
    ''' Modify is enabled only when an item is selected, the trimmed text is not empty, and the text
    ''' differs from the name saved in Tag.
    ''' </summary>
    Private Sub TxtfuncName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtfuncName.TextChanged
        If Not Me.LbFunctions.SelectedItem Is Nothing Then
            If (Not Me.TxtfuncName.Text.Trim = String.Empty) Then
                If (Me.TxtfuncName.Tag <> Me.TxtfuncName.Text.Trim) Then
                    Me.ButtModifyFunc.Enabled = True
                Else
                    Me.ButtModifyFunc.Enabled = False
                End If
            Else
                Me.ButtModifyFunc.Enabled = False
            End If
        Else
            Me.ButtModifyFunc.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Repositions the form on screen through the shared utility when it is first shown.
    ''' </summary>
    Private Sub UpdateFunctions_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
