' Keeps the unit category settings in two places: an XML file in the local settings folder, and an
' Xrecord named "HyDrawUnitSettings" in the extension dictionary of the drawing's named objects
' dictionary. The constructor sets the file path, optionally copies the file into the drawing, and
' then loads the settings. When loading, the drawing's copy is preferred, and when there is none
' the file's settings are used and written into the drawing. Saving serializes the Units tree to
' XML and splits its UTF-8 bytes into binary chunks of at most 127 bytes between "{" and "}"
' control strings; reading joins those chunks back and deserializes them. Units holds UnitCategory
' items, each UnitCategory holds Unit items, and all three are shaped for XmlSerializer and
' exposed to COM.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.CodeDom.Compiler
Imports System.Reflection
Imports System.Text
Imports System.Xml.Schema
Imports System.Xml.Serialization

<ComClass(HyDrawUnits.ClassId, HyDrawUnits.InterfaceId, HyDrawUnits.EventsId)> _
Public Class HyDrawUnits

    ''' <summary>
    ''' Fixed GUIDs used by the ComClass attribute above for the COM class, its interface and its
    ''' event interface. Changing them changes the class's COM identity.
    ''' </summary>
    Public Const ClassId As String = "B6A3B7C5-9CA7-4AE8-BB94-53F990A5676D"
    Public Const InterfaceId As String = "B8CC8040-5384-4959-9206-93844ADC7973"
    Public Const EventsId As String = "F2CF3625-09B5-4BFA-927C-6EB5B24D8625"

    ''' <summary>
    ''' Settings currently held by this object. The Categories getter hands out this same instance,
    ''' so changes made through it reach the file and the drawing only when Categories is assigned
    ''' again.
    ''' </summary>
    Private mvarUnitCategoriesProp As Units
    ''' <summary>
    ''' Full path of HyDrawUnits.xml in the local settings folder. It is set in the constructor
    ''' before any read or write uses it.
    ''' </summary>
    Private mvarUnitCategoriesFile As String
    Dim oDoc As Document

    ''' <summary>
    ''' Order matters here. The path must be set before ResetDocSettings or ReadCategoryProperty
    ''' runs. A reset runs first, so the read that follows finds the file's settings already stored
    ''' in the drawing.
    ''' </summary>
    Public Sub New(ByVal acDoc As Autodesk.AutoCAD.ApplicationServices.Document, Optional ResetUnit As Boolean = False)
        Dim hyUtil As New CUtility
        ' oDoc is acDoc, or the active document when acDoc is Nothing. The reset and the
        ' Categories setter act on oDoc, while the read uses acDoc.
        oDoc = If(acDoc, Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        mvarUnitCategoriesFile = hyUtil.LocalSettingsPath + "\HyDrawUnits.xml"
        If ResetUnit Then ResetDocSettings(oDoc) ' read the xml file, return content and save in the settings file for the document.
        ReadCategoryProperty(acDoc)
        hyUtil = Nothing
    End Sub


    Property Categories() As Units
        Get
            Return mvarUnitCategoriesProp
        End Get
        Set(ByVal value As Units)
            mvarUnitCategoriesProp = value
            ' Each assignment rewrites the local file and, when oDoc is set, the drawing record as
            ' well.
            SaveCategoryProperty(mvarUnitCategoriesProp, oDoc)
        End Set
    End Property
    ''' <summary>
    ''' Returns category names in array order and expects a loaded, non-Nothing UnitCategories
    ''' array. An empty array gives an upper bound of -1 and so an empty String array.
    ''' </summary>
    ReadOnly Property CateroryList As String()
        Get
            Dim tUnitsArray(mvarUnitCategoriesProp.UnitCategories.Length - 1) As String
            For i As Integer = 0 To mvarUnitCategoriesProp.UnitCategories.Length - 1
                tUnitsArray(i) = mvarUnitCategoriesProp.UnitCategories(i).Name
            Next
            Return tUnitsArray
        End Get
    End Property

    ''' <summary>
    ''' Returns the decoded text of the named record from the extension dictionary of the named
    ''' objects dictionary. A drawing with no extension dictionary, a missing record or any
    ''' exception gives an empty string, because the transaction is aborted and StrContents keeps
    ''' its initial value.
    ''' </summary>
    Private Shared Function ReadUnitSettings(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal XRecordName As String) As String
        Dim StrContents As String = String.Empty
        Dim setDict, extDictDoc As DBDictionary
        Using Trans As Transaction = Doc.TransactionManager.StartTransaction
            Try
                setDict = Doc.Database.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
                Dim extDictId As ObjectId = setDict.ExtensionDictionary
                If extDictId.IsNull = False Then
                    extDictDoc = extDictId.GetObject(OpenMode.ForRead)
                    ' read the contents and return it as a string.
                    StrContents = ReadUnitDictionary(extDictDoc, XRecordName)
                End If
                Trans.Commit()
            Catch ex As Exception
                Trans.Abort()
            End Try
        End Using
        Return StrContents
    End Function
    ''' <summary>
    ''' GetAt throws when XRecordName is not in the dictionary, and the catch turns that into an
    ''' empty string. This method starts its own transaction, which nests inside the caller's when
    ''' it is called from ReadUnitSettings.
    ''' </summary>
    Public Shared Function ReadUnitDictionary(ByVal DictionaryIn As DBDictionary, ByVal XRecordName As String) As String
        Dim StrContents As String = String.Empty
        Using Trans As Transaction = DictionaryIn.Database.TransactionManager.StartTransaction
            Try
                Dim Xrec As Xrecord = DictionaryIn.GetAt(XRecordName).GetObject(OpenMode.ForRead)
                StrContents = GetUnitStrFromBuffer(Xrec.Data, XRecordName)
                Trans.Commit()
            Catch ex As Exception
                Trans.Abort()
            End Try
        End Using
        Return StrContents
    End Function
    ''' <summary>
    ''' Rebuilds the stored text only for the "HyDrawUnitSettings" record; for any other name the
    ''' loop skips every value and the result stays empty. Binary chunks are counted only after a
    ''' "{" control string, and reading stops at "}", so the leading Text value holding the file
    ''' name is ignored.
    ''' </summary>
    Private Shared Function GetUnitStrFromBuffer(ByVal myResBuffer As ResultBuffer, XRecordName As String) As String
        Dim ReadOn As Boolean
        Dim rSize As Integer
        Dim rStart As Integer = 1
        Dim rBuffer(), dBytes() As Byte
        Dim strResults As String = String.Empty

        Dim rec As TypedValue
        Dim ResultEnum As ResultBufferEnumerator = myResBuffer.GetEnumerator()
        While ResultEnum.MoveNext()
            rec = ResultEnum.Current
            If XRecordName = "HyDrawUnitSettings" Then
                If rec.TypeCode = DxfCode.ControlString Then
                    Select Case rec.Value
                        Case "{"
                            ReadOn = True
                        Case "}"
                            Exit While
                    End Select
                End If
                If ReadOn And (rec.TypeCode = DxfCode.BinaryChunk Or rec.TypeCode = DxfCode.ExtendedDataBinaryChunk) Then
                    dBytes = rec.Value
                    ' rStart marks the first chunk, which starts the buffer at offset 0; later
                    ' chunks are appended at the current length. For example, chunks of 127 and 40
                    ' bytes make rBuffer 127 bytes long and then 167 bytes, with the second chunk
                    ' copied at offset 127.
                    If rStart = 1 Then
                        rSize = 0
                        rStart = 2
                    Else
                        rSize = rBuffer.Length
                        rStart += 1
                    End If
                    ReDim Preserve rBuffer(rSize + dBytes.Length - 1)
                    dBytes.CopyTo(rBuffer, rSize)
                End If
            End If
        End While

        ' When no chunk was found, rBuffer is still Nothing and the result is an empty string.
        If Not IsNothing(rBuffer) Then strResults = ByteArrayToStr(rBuffer)
        Try
            If XRecordName = "HyDrawUnitSettings" Then
                If Not strResults.StartsWith("<?") Then
                    ' A leading "???" left by an ASCII-decoded byte order mark is dropped so the
                    ' text starts at the XML declaration.
                    If strResults.StartsWith("???") Then strResults = strResults.Remove(0, 3)
                End If
            End If
        Catch ex As Exception

        End Try
        Return strResults
    End Function
    ''' <summary>
    ''' Shared and public, so other code that joins chunk bytes itself can decode them the same way.
    ''' </summary>
    Public Shared Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        'Convert the byte data to a string
        Dim strTemp As New System.Text.UTF8Encoding()
        ' The drawing copy is written as UTF-8, so it is decoded as UTF-8. Unit.DisplayName still
        ' maps "??" left by older ASCII decoding back.
        Return strTemp.GetString(dBytes)
    End Function

    ''' <summary>
    ''' Returns the drawing's copy as a Units tree. It returns Nothing when the drawing holds no
    ''' text, when the XML does not deserialize, or when anything else throws. The text is first
    ''' written to DocSettings.xml in the local settings folder, overwriting that file on each call,
    ''' and is then deserialized from that file.
    ''' </summary>
    Private Shared Function GetDocUnitSetting(ByVal Doc As Autodesk.AutoCAD.ApplicationServices.Document) As Units
        Try
            GetDocUnitSetting = Nothing
            Dim sContents As String = String.Empty
            Dim hyUtil As New CUtility
            Dim mvarDocUnitCategoriesFile As String = hyUtil.LocalSettingsPath + "\DocSettings.xml"
            hyUtil = Nothing
            sContents = ReadUnitSettings(Doc, "HyDrawUnitSettings")
            If sContents.Trim Is String.Empty Then Exit Function
            Dim sr As IO.StreamWriter = New IO.StreamWriter(mvarDocUnitCategoriesFile)
            sr.Write(sContents)
            sr.Close()
            sr = Nothing

            Dim tox As IO.StreamReader = New IO.StreamReader(mvarDocUnitCategoriesFile)
            Dim x As System.Xml.Serialization.XmlSerializer = _
            New System.Xml.Serialization.XmlSerializer(GetType(Units))
            Dim tCategories As Units = Nothing
            Try
                tCategories = x.Deserialize(tox)
            Catch ex As Exception

            End Try

            tox.Close()
            x = Nothing
            tox = Nothing
            hyUtil = Nothing
            Return tCategories
        Catch Ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Replaces the drawing's record with the local file's settings. If the file cannot be opened,
    ''' Nothing is passed on and SaveDocUnitSetting falls back to loading the file's XML itself. If
    ''' deserializing fails, an empty Units is passed instead.
    ''' </summary>
    Private Sub ResetDocSettings(acDoc As Document)
        Dim mvrUnitCategoriesProp As Units = Nothing
        Dim x As System.Xml.Serialization.XmlSerializer = _
            New System.Xml.Serialization.XmlSerializer(GetType(Units))
        Dim toX As IO.StreamReader = Nothing
        Try
            toX = New IO.StreamReader(mvarUnitCategoriesFile)
            mvrUnitCategoriesProp = New Units
            mvrUnitCategoriesProp = x.Deserialize(toX)
            toX.Close()
            x = Nothing
            toX = Nothing
        Catch ex As Exception
            If toX IsNot Nothing Then toX.Close()
        End Try
        SaveDocUnitSetting(mvrUnitCategoriesProp, acDoc)
    End Sub


    ''' <summary>
    ''' Chooses which settings to hold. The local file is read first; a read failure shows its
    ''' message and leaves the file settings as Nothing or as an empty Units. Without a drawing, the
    ''' file settings are used. With a drawing, its stored copy wins, and when it has none, the file
    ''' settings are written into the drawing and used.
    ''' </summary>
    Sub ReadCategoryProperty(ByVal acDoc As Autodesk.AutoCAD.ApplicationServices.Document)
        Dim mvrDocUnitCategoriesProp As Units = Nothing
        Dim dUnitCategoriesProps As Units = Nothing
        Dim x As System.Xml.Serialization.XmlSerializer = _
           New System.Xml.Serialization.XmlSerializer(GetType(Units))
        Dim tSelectedFile As String = mvarUnitCategoriesFile
        Dim toX As IO.StreamReader = Nothing
        Try
            toX = New IO.StreamReader(tSelectedFile)
            dUnitCategoriesProps = New Units
            dUnitCategoriesProps = x.Deserialize(toX)
            toX.Close()
            x = Nothing
            toX = Nothing
        Catch ex As Exception
            If toX IsNot Nothing Then toX.Close()
            MsgBox(ex.Message)
            mvarUnitCategoriesProp = New Units
        End Try

        If acDoc Is Nothing Then
            mvarUnitCategoriesProp = New Units
            mvarUnitCategoriesProp = dUnitCategoriesProps
            Exit Sub
        End If

        Try
            mvrDocUnitCategoriesProp = GetDocUnitSetting(acDoc)
        Catch ex As Exception

        End Try
        ' Nothing here covers both a drawing without a record and a record that would not
        ' deserialize. In either case the record is rewritten from the file.
        If mvrDocUnitCategoriesProp Is Nothing Then
            Try
                SaveDocUnitSetting(dUnitCategoriesProps, acDoc)
            Catch ex As Exception

            End Try
            mvarUnitCategoriesProp = New Units
            mvarUnitCategoriesProp = dUnitCategoriesProps
        Else
            ' With at least two categories, when the category at index 1 has no Units,
            ' units are filled in from the local file by InternalName before SaveDocUnitSetting
            ' runs for the drawing.
            If mvrDocUnitCategoriesProp.UnitCategories IsNot Nothing AndAlso mvrDocUnitCategoriesProp.UnitCategories.Length > 1 AndAlso mvrDocUnitCategoriesProp.UnitCategories(1).Units Is Nothing Then
                UpdateDocUnits(mvrDocUnitCategoriesProp, dUnitCategoriesProps)
                SaveDocUnitSetting(mvrDocUnitCategoriesProp, acDoc)
            End If
            mvarUnitCategoriesProp = New Units
            mvarUnitCategoriesProp = mvrDocUnitCategoriesProp

        End If

    End Sub

    ''' <summary>
    ''' For each drawing category, copies the Units array of the first file category that has the
    ''' same InternalName; categories without a match keep their Units. The array reference is
    ''' assigned rather than cloned, so both trees then share it. Exceptions, such as those from a
    ''' Nothing array, are shown in a message box, and the categories updated so far stay updated.
    ''' </summary>
    Private Sub UpdateDocUnits(ByRef DocUnitSetting As Units, ByRef AppUnitSetting As Units)
        Try
            For i As Integer = 0 To DocUnitSetting.UnitCategories.Length - 1
                For j As Integer = 0 To AppUnitSetting.UnitCategories.Length - 1
                    If DocUnitSetting.UnitCategories(i).InternalName = AppUnitSetting.UnitCategories(j).InternalName Then
                        DocUnitSetting.UnitCategories(i).Units = AppUnitSetting.UnitCategories(j).Units
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the local file's contents with obj and then updates the drawing when acDoc is
    ''' given. If writing the file throws, the exception leaves this method and the drawing is not
    ''' updated.
    ''' </summary>
    Sub SaveCategoryProperty(ByVal obj As Units, acDoc As Document)

        Dim x As System.Xml.Serialization.XmlSerializer
        Dim toFile As String = mvarUnitCategoriesFile
        x = New System.Xml.Serialization.XmlSerializer(GetType(Units))
        Dim tox As New IO.StreamWriter(toFile)
        ' The file is written before SaveDocUnitSetting runs, which stores obj in the drawing.
        x.Serialize(tox, obj)
        tox.Close()
        x = Nothing
        tox = Nothing
        If acDoc Is Nothing = False Then SaveDocUnitSetting(obj, acDoc)
    End Sub
    ''' <summary>
    ''' Stores obj in the drawing as one Xrecord: a Text value with the file name, a "{" control
    ''' string, the UTF-8 bytes of the XML in chunks of at most 127 bytes, and a closing "}".
    ''' GetUnitStrFromBuffer reads exactly this layout back. PushDbmod, with PopDbmod in the Finally
    ''' block, keeps the save from changing the drawing's DBMOD value even when a step throws.
    ''' </summary>
    Private Sub SaveDocUnitSetting(ByVal obj As Units, ByVal Doc As Document)
        Doc.PushDbmod()
        Try
        Dim acLckDoc As DocumentLock
        Dim tUTF8Encoding As Encoding
        Dim xmlString As String
        Dim Last As Integer
        Dim bytesRead() As Byte

        Dim hyUtil As New CUtility
        ' The stored record is obj serialized as XML; only when obj is Nothing is the text of
        ' the local HyDrawUnits.xml on disk stored instead.
        Dim dest As String = hyUtil.LocalSettingsPath + "\HyDrawUnits.xml"
        hyUtil = Nothing
        Dim fi As New System.IO.FileInfo(dest)

        'write property name to the buffer
        Dim myResbuf As New ResultBuffer(New TypedValue(DxfCode.Text, fi.Name))
        myResbuf.Add(New TypedValue(DxfCode.ControlString, "{"))

        Dim xmldoc As New System.Xml.XmlDocument
        If obj Is Nothing Then
            xmldoc.Load(dest)
        Else
            ' Serializing into memory and loading the result into XmlDocument gives the whole
            ' markup as one string through InnerXml.
            Dim ms As New System.IO.MemoryStream
            Dim sw As New System.IO.StreamWriter(ms)
            Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(Units))
            xs.Serialize(sw, obj)
            sw.Flush()
            ms.Position = 0
            xmldoc.Load(ms)
            sw.Close()
        End If
        xmlString = xmldoc.InnerXml
        tUTF8Encoding = New System.Text.UTF8Encoding
        ReDim bytesRead(126)
        Last = 0
        ' Loop until all bytes are read between the last and the current position
        Dim bBytes() As Byte = tUTF8Encoding.GetBytes(xmlString)

        ' The loop bound uses floating division and is rounded, so the loop can run one pass more
        ' than there are chunks; the ElseIf guard makes that extra pass add nothing. For example,
        ' 300 bytes gives a bound of 2, and three passes add 127, 127 and 46 bytes. 200 bytes also
        ' gives a bound of 2, adding 127 and 73 bytes and then nothing.
        For dCount As Integer = 0 To (bBytes.Length - 1) / 127

            ' The comparison is strictly less than, so a final block of exactly 127 bytes goes
            ' through the remainder branch.
            If Last < bBytes.Length - 127 Then
                System.Array.Copy(bBytes, Last, bytesRead, 0, 127)
                myResbuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, bytesRead))
                Last += 127
            ElseIf Last < bBytes.Length Then
                Dim remainder As Integer = bBytes.Length - Last
                ' The last chunk gets its own array sized to the remaining bytes, so no padding is
                ' stored.
                ReDim bytesRead(remainder - 1)
                System.Array.Copy(bBytes, Last, bytesRead, 0, remainder)
                myResbuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, bytesRead))
                Last += 127
            End If
        Next

        myResbuf.Add(New TypedValue(DxfCode.ControlString, "}"))
        ' The document is locked around the database write and unlocked right after it.
        acLckDoc = Doc.LockDocument()
        'Adds the specified resultbuffer to the extension dictionary.
        AddToExtDictionary(Doc.Database.NamedObjectsDictionaryId, "HyDrawUnitSettings", myResbuf)
        acLckDoc.Dispose()
        Finally
            Doc.PopDbmod()
        End Try
    End Sub

    ''' <summary>
    ''' Builds an xdata-style buffer: the application name followed by UTF-8 chunks of at most 127
    ''' bytes, using the same chunking as SaveDocUnitSetting. It has no "{" and "}" markers, so
    ''' GetUnitStrFromBuffer collects nothing from it.
    ''' </summary>
    Friend Shared Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As ResultBuffer
        'This function returns a resultbuffer of the specified string

        Dim myResbuf As New ResultBuffer
        myResbuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))
        Dim tUTF8Encoding As New System.Text.UTF8Encoding
        Dim bytesRead(126), bBytes() As Byte
        Dim Last As Integer = 0
        ' Convert the text string to a series of bytes
        bBytes = tUTF8Encoding.GetBytes(Str)
        ' Loop until all bytes are read between the last and the current position
        For dCount As Integer = 0 To (bBytes.Length - 1) / 127
            ' Read the next string into the byte array
            If Last < bBytes.Length - 127 Then
                System.Array.Copy(bBytes, Last, bytesRead, 0, 127)
                myResbuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, bytesRead))
                Last += 127
            ElseIf Last < bBytes.Length Then
                Dim remainder As Integer = bBytes.Length - Last
                ReDim bytesRead(remainder - 1)
                System.Array.Copy(bBytes, Last, bytesRead, 0, remainder)
                myResbuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, bytesRead))
                Last += 127
            End If
        Next

        Return myResbuf
    End Function
    ''' <summary>
    ''' Writes EntryData as an Xrecord under EntryName in the object's extension dictionary, inside
    ''' its own transaction. Any failure aborts the transaction, so nothing is stored and no error
    ''' reaches the caller.
    ''' </summary>
    Private Sub AddToExtDictionary(ByVal EntityID As ObjectId, ByVal EntryName As String, ByVal EntryData As ResultBuffer)
        'Adds the specified resultbuffer to the extension dictionary of the specified object
        Dim extDict As DBDictionary
        Dim curObj As DBObject
        Using Trans As Transaction = EntityID.Database.TransactionManager.StartTransaction
            Try
                curObj = EntityID.GetObject(OpenMode.ForWrite)
                Dim xRecord As New Xrecord
                xRecord.Data = EntryData
                'Create the extension dictionary.
                Try
                    ' Errors here are ignored, and the code goes on to open the object's existing
                    ' ExtensionDictionary.
                    curObj.CreateExtensionDictionary()
                Catch
                End Try
                'Add the xrecord to the extension dictionary.
                extDict = curObj.ExtensionDictionary.GetObject(OpenMode.ForWrite)
                ' SetAt is called with a fixed name, so each save takes the place of the previous
                ' record.
                extDict.SetAt(EntryName, xRecord)
                ' The new Xrecord is registered with the transaction so that it is committed along
                ' with it.
                Trans.AddNewlyCreatedDBObject(xRecord, True)
                Trans.Commit()
            Catch ex As Exception
                Trans.Abort()
            End Try
        End Using
    End Sub

#Region "Setting Units Classes"

    ''' <summary>
    ''' One category of units, with its metric and imperial primary and alternate unit names and its
    ''' list of Unit items. Its lookups scan Units in order, return the first match, and expect the
    ''' Units array to be set.
    ''' </summary>
    <Serializable(), _
     ComClass(UnitCategory.ClassId, UnitCategory.InterfaceId, UnitCategory.EventsId), _
     GeneratedCode("xsd", "2.0.50727.42"), _
     XmlType(AnonymousType:=True)> _
    Public Class UnitCategory

        Public Const ClassId As String = "0723516B-AD6A-4947-A6CF-4AAA78D4C641"
        Public Const InterfaceId As String = "E07991D3-4CBC-4445-8275-D1F6B2C411E9"
        Public Const EventsId As String = "B20513A5-E051-4469-8257-62942F85E845"


        Private mvarUnitCatID As Integer = 0
        Private mvrCatName As String = String.Empty
        Private mvrCatInternalName As String = String.Empty
        Private mvrPrimaryUnitMetric As String = String.Empty
        Private mvarAlternateUnitMetric As String = String.Empty
        Private mvrPrimaryUnitImperial As String = String.Empty
        Private mvrAlternateUnitImperial As String = String.Empty
        Private mvrUnits() As Unit



        Property ID() As Integer
            Get
                Return mvarUnitCatID
            End Get
            Set(ByVal value As Integer)
                mvarUnitCatID = value
            End Set
        End Property
        Property Name() As String
            Get
                Return mvrCatName
            End Get
            Set(ByVal value As String)
                mvrCatName = value
            End Set
        End Property
        Property InternalName() As String
            Get
                Return mvrCatInternalName
            End Get
            Set(ByVal value As String)
                mvrCatInternalName = value
            End Set
        End Property
        Property PrimaryUnitMetric() As String
            Get
                Return mvrPrimaryUnitMetric
            End Get
            Set(ByVal value As String)
                mvrPrimaryUnitMetric = value
            End Set
        End Property
        Property AlternateUnitMetric() As String
            Get
                Return mvarAlternateUnitMetric
            End Get
            Set(ByVal value As String)
                mvarAlternateUnitMetric = value
            End Set
        End Property
        Property PrimaryUnitImperial() As String
            Get
                Return mvrPrimaryUnitImperial
            End Get
            Set(ByVal value As String)
                mvrPrimaryUnitImperial = value
            End Set
        End Property
        Property AlternateUnitImperial() As String
            Get
                Return mvrAlternateUnitImperial
            End Get
            Set(ByVal value As String)
                mvrAlternateUnitImperial = value
            End Set
        End Property
        Property Units() As Unit()
            Get
                Return mvrUnits
            End Get
            Set(ByVal value As Unit())
                mvrUnits = value
            End Set
        End Property
        ReadOnly Property UnitByInternalName(ByVal UnitInternalName As String) As Unit
            Get
                For t As Integer = 0 To mvrUnits.Length - 1
                    If mvrUnits(t).InternalName = UnitInternalName Then
                        Return mvrUnits(t)
                    End If
                Next
                Return Nothing
            End Get
        End Property
        ReadOnly Property UnitByDisplayName(ByVal UnitName As String) As Unit
            Get
                For t As Integer = 0 To mvrUnits.Length - 1
                    ' XML entity references in the argument are decoded before the compare, and
                    ' DisplayName decodes "&deg;" and "&mu;". So "&deg;C" matches a unit stored as
                    ' "°C".
                    If mvrUnits(t).DisplayName = ReplaceCharatersFromXmlString(UnitName) Then
                        Return mvrUnits(t)
                    End If
                Next
                Return Nothing
            End Get
        End Property
        ReadOnly Property UnitExist(ByVal UnitInternalName As String) As Boolean
            Get
                For t As Integer = 0 To mvrUnits.Length - 1
                    If mvrUnits(t).InternalName = UnitInternalName Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Grows the array by one and appends the unit; a Nothing array becomes a one-element
        ''' array.
        ''' </summary>
        Sub AddUnit(ByVal Unit As Unit)
            If mvrUnits Is Nothing Then
                ReDim Preserve mvrUnits(0)
                mvrUnits(0) = Unit
            Else
                ReDim Preserve mvrUnits(mvrUnits.Length)
                mvrUnits(mvrUnits.Length - 1) = Unit
            End If

        End Sub

        ''' <summary>
        ''' Shifts the later units left over Index and drops the last slot. For example, with four
        ''' units and Index 1, items 2 and 3 move to 1 and 2, and the array is then cut to three.
        ''' </summary>
        Sub RemoveUnit(ByVal Index As Integer)
            Dim quantity As Integer = mvrUnits.Length
            For i As Integer = Index To mvrUnits.Length - 2
                mvrUnits(i) = mvrUnits(i + 1)
            Next
            ReDim Preserve mvrUnits(mvrUnits.Length - 2)
        End Sub

        ''' <summary>
        ''' Decodes XML entity references. "&amp;amp;" is handled last so that text like
        ''' "&amp;amp;lt;" comes out as "&amp;lt;" and is not decoded a second time to "&lt;".
        ''' </summary>
        Private Function ReplaceCharatersFromXmlString(ByVal s As String) As String
            'Replace characters sequence that needs replacing for XML
            s = s.Replace("&lt;", "<")
            s = s.Replace("&gt;", ">")
            s = s.Replace("&quot;", """")
            s = s.Replace("&apos;", "'")
            s = s.Replace("&deg;", "°")
            s = s.Replace("&mu;", "μ")
            s = s.Replace("&amp;", "&")
            Return s
        End Function
    End Class

    ''' <summary>
    ''' Root of the settings tree and the type given to XmlSerializer; its categories are serialized
    ''' as an array of unqualified elements. Lookups return the first category that matches and
    ''' expect UnitCategories to be set.
    ''' </summary>
    <Serializable(), _
     ComClass(Units.ClassId, Units.InterfaceId, Units.EventsId), _
     GeneratedCode("xsd", "2.0.50727.42"), _
     XmlType(AnonymousType:=True)> _
    Public Class Units
        Public Const ClassId As String = "D100A1AB-F8CD-40FE-B969-ADFBF613E250"
        Public Const InterfaceId As String = "7FF6F701-C811-4DD7-9B85-4EE6BFFF59D9"
        Public Const EventsId As String = "DD780804-6952-47B0-A3A9-855BB1C83C17"

        Private mvrUnitCategory() As UnitCategory
        <XmlArrayAttribute(Form:=XmlSchemaForm.Unqualified), _
         Obfuscation(Exclude:=True, ApplyToMembers:=False)> _
        Public Property UnitCategories() As UnitCategory()
            Get
                Return mvrUnitCategory
            End Get
            Set(ByVal value As UnitCategory())
                mvrUnitCategory = value
            End Set
        End Property
        ReadOnly Property UnitCategory(ByVal CategoryID As Integer) As UnitCategory
            Get
                For i As Integer = 0 To mvrUnitCategory.Length - 1
                    If mvrUnitCategory(i).ID = CategoryID Then
                        Return mvrUnitCategory(i)
                    End If
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Despite its name, this matches a category's Name, not a unit.
        ''' </summary>
        ReadOnly Property UnitByDisplayName(ByVal CategoryName As String) As UnitCategory
            Get
                For i As Integer = 0 To mvrUnitCategory.Length - 1
                    If mvrUnitCategory(i).Name = CategoryName Then Return mvrUnitCategory(i)
                Next
                Return Nothing
            End Get
        End Property
        ReadOnly Property UnitByInternalName(ByVal CatInternalName As String) As UnitCategory
            Get
                For i As Integer = 0 To mvrUnitCategory.Length - 1
                    If mvrUnitCategory(i).InternalName = CatInternalName Then Return mvrUnitCategory(i)
                Next
                Return Nothing
            End Get
        End Property
        ReadOnly Property UnitCategoryExist(ByVal CategoryInternalName As String) As Boolean
            Get
                For i As Integer = 0 To mvrUnitCategory.Length - 1
                    If mvrUnitCategory(i).InternalName = CategoryInternalName Then Return True
                Next
                Return False
            End Get
        End Property

        ReadOnly Property UnitCategoryExistByID(ByVal CategoryID As Integer) As Boolean
            Get
                For i As Integer = 0 To mvrUnitCategory.Length - 1
                    If mvrUnitCategory(i).ID = CategoryID Then Return True
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Same append as UnitCategory.AddUnit: ReDim Preserve grows the array by one, and a
        ''' Nothing array becomes a one-element array.
        ''' </summary>
        Sub AddCaterory(ByVal Category As UnitCategory)
            If mvrUnitCategory Is Nothing Then
                ReDim Preserve mvrUnitCategory(0)
                mvrUnitCategory(0) = Category
            Else
                ReDim Preserve mvrUnitCategory(mvrUnitCategory.Length)
                mvrUnitCategory(mvrUnitCategory.Length - 1) = Category
            End If
        End Sub

        ''' <summary>
        ''' Removing the last index skips the loop and only shrinks the array.
        ''' </summary>
        Sub RemoveCaterory(ByVal quantityIndex As Integer)
            Dim quantity As Integer = mvrUnitCategory.Length
            For i As Integer = quantityIndex To mvrUnitCategory.Length - 2
                mvrUnitCategory(i) = mvrUnitCategory(i + 1)
            Next
            ReDim Preserve mvrUnitCategory(mvrUnitCategory.Length - 2)
        End Sub

    End Class

    ''' <summary>
    ''' A single unit: its stored display text and the internal name that lookups match on.
    ''' </summary>
    <Serializable(), _
     ComClass(Unit.ClassId, Unit.InterfaceId, Unit.EventsId), _
     XmlType(AnonymousType:=True), _
     GeneratedCode("xsd", "2.0.50727.42")> _
    Public Class Unit

        Public Const ClassId As String = "71723347-5B3E-4E51-B65E-E6EEE5EF3865"
        Public Const InterfaceId As String = "3139FC7F-5F5D-4397-85B6-EAC7927E3D2A"
        Public Const EventsId As String = "56EE12B3-6C1F-4993-8386-B0B97B882996"

        Private mvrUnitName As String = String.Empty
        Private mvrUnitInternalName As String = String.Empty
        Property DisplayName() As String
            Get
                ' Text decoded as ASCII turns each "°", "μ" or "Ω" into "??", so "??" alone
                ' cannot tell them apart. Here the internal name picks the symbol. These checks
                ' must stay ahead of the generic "??" case below, which assumes "°".
                If mvrUnitInternalName = "microns" And (mvrUnitName = "°" Or mvrUnitName = "??") Then
                    Return "μ"
                ElseIf mvrUnitInternalName = "ohm" And (mvrUnitName = "°" Or mvrUnitName = "??" Or mvrUnitName.ToUpperInvariant = "O") Then
                    Return "Ω"
                ElseIf mvrUnitInternalName = "milliohm" And (mvrUnitName = "m°" Or mvrUnitName = "m??" Or mvrUnitName.ToUpperInvariant = "MO") Then
                    Return "mΩ"
                ElseIf mvrUnitName.Contains("&deg;") Then
                    Return mvrUnitName.Replace("&deg;", "°")
                ElseIf mvrUnitName.Contains("??") Then
                    Return mvrUnitName.Replace("??", "°")
                ElseIf mvrUnitName.Contains("&mu;") Then
                    Return mvrUnitName.Replace("&mu;", "μ")
                Else
                    Return mvrUnitName
                End If

            End Get
            Set(ByVal value As String)
                ' The setter stores text unchanged, while XmlSerializer reads DisplayName through
                ' the getter, so saving writes the mapped symbol.
                mvrUnitName = value
            End Set
        End Property
        Property InternalName() As String
            Get
                Return mvrUnitInternalName
            End Get
            Set(ByVal value As String)
                mvrUnitInternalName = value
            End Set
        End Property
    End Class

#End Region

End Class
