' Keeps the set of connection-line types, each with a display name, internal name, layer, colour,
' line pattern, weight and scale, and stores it as XML through XmlSerializer. ConnectionConfig's
' constructor reads ConnectionLineProperty.xml from the local settings folder. If that fails, it
' falls back to an embedded default chosen by culture (Italian for it-IT), and if that also fails
' it holds an empty Connections. Assigning ConnectionLines writes the whole set straight back to
' the same file. Connections wraps the ConnectionType array with lookups by internal or display
' name. ConnectionType converts between its stored packed-RGB colour text and AutoCAD colour
' indexes, and derives an internal name from known English or Italian display names.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Reflection
Imports Autodesk.AutoCAD.Colors
Imports RenneRo

<Microsoft.VisualBasic.ComClass("19D309C7-5A77-45EA-AD65-8C002896C55A", "B676935F-F262-478E-B9D7-85AFE1DA6F95", "7A8CCA1A-5F26-4696-BCB3-C50A91973E0A")> _
Public Class ConnectionConfig
    ''' <summary>
    ''' These three constants repeat the GUIDs given in the ComClass attribute above and must stay
    ''' identical to them.
    ''' </summary>
    Public Const ClassId As String = "19D309C7-5A77-45EA-AD65-8C002896C55A"
    Public Const InterfaceId As String = "B676935F-F262-478E-B9D7-85AFE1DA6F95"
    Public Const EventsId As String = "7A8CCA1A-5F26-4696-BCB3-C50A91973E0A"

    ''' <summary>
    ''' The single in-memory set that every public member reads; after the constructor returns it is
    ''' always assigned, because each read path, including every failure branch, sets it.
    ''' </summary>
    Private mvarConnLineProps As Connections
    ''' <summary>
    ''' Full path of the settings file, fixed once in the constructor and shared by reading and
    ''' saving.
    ''' </summary>
    Private mvarConnectionLineFile As String


    Public Sub New()
        Dim util As CUtility = New CUtility
        ' The path must be set before ReadConnectionLineProperty runs, because that method reads
        ' this field.
        mvarConnectionLineFile = String.Concat(util.LocalSettingsPath, "\ConnectionLineProperty.xml")
        Me.ReadConnectionLineProperty()
        util = Nothing
    End Sub

    Public Property ConnectionLines() As Connections
        Get
            Return mvarConnLineProps
        End Get
        Set(ByVal value As Connections)
            ' The new set is stored before saving, so if SaveConnectionLineProperty throws, the
            ' caller gets the exception but the in-memory set has already changed.
            mvarConnLineProps = value
            Me.SaveConnectionLineProperty()
        End Set
    End Property

    Public ReadOnly Property ConnectionLinesLst() As String()
        Get
            ' Names come out in the same order as ConnectionTypes, so an index chosen from this
            ' list addresses the same entry in ConnectionLines.ConnectionTypes.
            Dim list(mvarConnLineProps.ConnectionTypes.Length - 1) As String
            Dim i As Integer
            For i = 0 To mvarConnLineProps.ConnectionTypes.Length - 1
                list(i) = mvarConnLineProps.ConnectionTypes(i).ConnectionTypeName
            Next
            Return list
        End Get
    End Property

    ''' <summary>
    ''' Reloads the culture-specific defaults from manifest resources and replaces the in-memory set
    ''' without saving it; to keep them, set ConnectionLines or call SaveConnectionLineProperty
    ''' afterwards. Any failure, including a missing resource, leaves an empty Connections.
    ''' </summary>
    Public Sub ReadDefaultConnectionLineProperty()
        Dim reader As XmlSerializer = New XmlSerializer(GetType(Connections))
        Dim ios As Stream
        Try
            Dim x As ResManager = New ResManager
            Dim lng As String = x.GetCurrentCulture.ToString
            ' Only the exact culture name it-IT selects the Italian defaults; other Italian
            ' cultures such as it-CH get the English file.
            If lng = "it-IT" Then
                ios = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("HyDrawCAD2021_Utility.ConnectionLineProperty_IT.xml")
            Else
                ios = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("HyDrawCAD2021_Utility.ConnectionLineProperty.xml")
            End If
            x = Nothing
            mvarConnLineProps = CType(reader.Deserialize(ios), Connections)
            ios.Close()
            reader = Nothing '' useless after the lines above so releasing
            ios = Nothing '' useless after the lines above so releasing
        Catch e As Exception
            mvarConnLineProps = New Connections
        End Try

    End Sub

    ''' <summary>
    ''' Tries the user file first and, on any exception (missing file, unreadable or malformed XML),
    ''' falls back to ReadDefaultConnectionPropertyXML, so a bad file never stops construction.
    ''' Nothing is written back here, so loaded defaults stay unsaved until the next save.
    ''' </summary>
    Public Sub ReadConnectionLineProperty()
        Dim reader As XmlSerializer = New XmlSerializer(GetType(Connections))

        Dim filename As String = mvarConnectionLineFile
        Dim xmler As StreamReader
        Try
            xmler = New StreamReader(filename)
            mvarConnLineProps = CType(reader.Deserialize(xmler), Connections)
        Catch ex As Exception
            ReadDefaultConnectionPropertyXML()
        Finally
            ' xmler is still Nothing when the StreamReader constructor itself failed, hence the
            ' check before closing.
            If Not (xmler Is Nothing) Then
                xmler.Close()
            End If
            reader = Nothing
            xmler = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Second default source: the XML text held in My.Resources strings, encoded to UTF-8 bytes and
    ''' read through a MemoryStream. Any failure leaves an empty Connections.
    ''' </summary>
    Private Sub ReadDefaultConnectionPropertyXML()
        Dim reader As XmlSerializer = New XmlSerializer(GetType(Connections))
        Dim xmler As StreamReader
        mvarConnLineProps = New Connections
        Dim x As ResManager = New ResManager
        Try
            Dim bytes() As Byte
            If x.GetCurrentCulture.ToString = "it-IT" Then
                bytes = Text.Encoding.UTF8.GetBytes(My.Resources.ConnectionLineProperty_IT)
            Else
                bytes = Text.Encoding.UTF8.GetBytes(My.Resources.ConnectionLineProperty)
            End If

            Dim ms As MemoryStream = New MemoryStream(bytes)
            xmler = New StreamReader(ms)
            mvarConnLineProps = CType(reader.Deserialize(xmler), Connections)
        Catch ex As Exception
            mvarConnLineProps = New Connections
        Finally
            If Not (xmler Is Nothing) Then
                xmler.Close()
            End If
            reader = Nothing
            xmler = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the settings file with the whole current set. The writer is opened outside the
    ''' Try, so a failure to open propagates at once. A failure during serialization still closes
    ''' the writer and then propagates, and the file may be left partly written. Because
    ''' XmlSerializer reads public read/write properties, saving runs the LineColor, LinePattern,
    ''' InternalName and IsISOChecked getters for every entry.
    ''' </summary>
    Public Sub SaveConnectionLineProperty()
        Dim reader As XmlSerializer = New XmlSerializer(GetType(Connections))

        Dim xmler As StreamWriter = New StreamWriter(mvarConnectionLineFile)
        Try
            reader.Serialize(xmler, mvarConnLineProps)
        Finally
            xmler.Close()
        End Try
        reader = Nothing
        xmler = Nothing

    End Sub

    ''' <summary>
    ''' Extracts one byte of a packed colour: Num 1 gives bits 0–7, 2 gives bits 8–15 and 3 gives
    ''' bits 16–23. In the OLE layout written by the LineColor setter these are red, green and blue.
    ''' Example: 65280 with Num 2 gives (65280 \ 256) And 255 = 255, full green. A value of 16777216
    ''' or more is reduced by 16777216 on each recursive call until it fits, so 16777471 yields the
    ''' same bytes as 255.
    ''' </summary>
    Private Shared Function GetRGB(ByRef RGBVal As Integer, ByRef Num As Short) As Integer
        If Num > 0 And Num < 4 And RGBVal > -1 And RGBVal < 16777216 Then
            Return CInt((RGBVal \ CLng(256 ^ (Num - 1))) And 255)
        Else
            Return GetRGB(RGBVal - 16777216, Num)
        End If
    End Function

    ''' <summary>
    ''' Maps an English or Italian display name, compared case-insensitively, to a fixed internal
    ''' name. Reservoir/Serbatoio become Tank and Control/Controllo become Pilot, while
    ''' Pressure/Pressione, Drain/Drenaggio, Suction/Aspirazione and Working/Lavoro become the
    ''' English word. Any other name is returned unchanged. ConnectionType.InternalName uses this
    ''' when no internal name is stored.
    ''' </summary>
    Private Shared Function GetInternalNameIfBlank(ByVal Name As String) As String
        If Name.ToUpperInvariant.Equals("Reservoir".ToUpperInvariant) Or
            Name.ToUpperInvariant.Equals("Serbatoio".ToUpperInvariant) Then
            Return "Tank"
        ElseIf Name.ToUpperInvariant.Equals("Pressure".ToUpperInvariant) Or
               Name.ToUpperInvariant.Equals("Pressione".ToUpperInvariant) Then
            Return "Pressure"

        ElseIf Name.ToUpperInvariant.Equals("Control".ToUpperInvariant) Or
            Name.ToUpperInvariant.Equals("Controllo".ToUpperInvariant) Then
            Return "Pilot"
        ElseIf Name.ToUpperInvariant.Equals("Drenaggio".ToUpperInvariant) Or
            Name.ToUpper.Equals("Drain".ToUpperInvariant) Then
            Return "Drain"
        ElseIf Name.ToUpperInvariant.Equals("Suction".ToUpperInvariant) Or
            Name.ToUpperInvariant.Equals("Aspirazione".ToUpperInvariant) Then
            Return "Suction"
        ElseIf Name.ToUpperInvariant.Equals("Working".ToUpperInvariant) Or
            Name.ToUpperInvariant.Equals("Lavoro".ToUpperInvariant) Then
            Return "Working"

        Else
            Return Name
        End If
    End Function

    ''' <summary>
    ''' Root object of the XML file. ConnectionTypes is its only public read/write property, so it
    ''' is the only member the serializer reads or writes; the parameterised lookups below are not
    ''' persisted.
    ''' </summary>
    <Serializable(),
Microsoft.VisualBasic.ComClass("035268E1-F2FA-4A6D-A7CE-70FD1EA1F08A", "A70DD193-3DFD-4E2B-BB34-4C42B3E5D7B9", "C146E329-9080-46FB-A2BD-8BDC0208218F")>
    <System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> Public Class Connections
        ''' <summary>
        ''' These constants must stay identical to the GUIDs in this class's ComClass attribute.
        ''' </summary>
        Public Const ClassId As String = "035268E1-F2FA-4A6D-A7CE-70FD1EA1F08A"
        Public Const InterfaceId As String = "A70DD193-3DFD-4E2B-BB34-4C42B3E5D7B9"
        Public Const EventsId As String = "C146E329-9080-46FB-A2BD-8BDC0208218F"

        Private mvrConnectionTypes() As ConnectionType
        <System.Xml.Serialization.XmlArray(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=False)>
        Public Property ConnectionTypes() As ConnectionType()
            Get
                Return Me.mvrConnectionTypes
            End Get
            Set(ByVal value As ConnectionType())
                Me.mvrConnectionTypes = value
            End Set
        End Property

        ''' <summary>
        ''' Matches InternalName exactly and case-sensitively, returning the first hit or Nothing.
        ''' ConnectionExists and the Get lookups below ignore case, so ConnectionExists("pressure")
        ''' can be True while this returns Nothing for the same text.
        ''' </summary>
        Public ReadOnly Property ConnectionType(ByVal InternalName As String) As ConnectionType
            Get
                For i As Integer = 0 To mvrConnectionTypes.Length - 1
                    If mvrConnectionTypes(i).InternalName = InternalName Then
                        Return mvrConnectionTypes(i)
                    End If
                Next
                Return Nothing
            End Get

        End Property

        Public ReadOnly Property ConnectionExists(ByVal InternalName As String) As Boolean
            Get
                For i As Integer = 0 To mvrConnectionTypes.Length - 1
                    If mvrConnectionTypes(i).InternalName.ToUpperInvariant = InternalName.ToUpperInvariant Then
                        Return True
                    End If
                Next
                Return False
            End Get

        End Property

        Public ReadOnly Property GetConnectionType(ByVal InternalName As String) As String
            Get
                For i As Integer = 0 To mvrConnectionTypes.Length - 1
                    If mvrConnectionTypes(i).InternalName.ToUpperInvariant = InternalName.ToUpperInvariant Then
                        Return mvrConnectionTypes(i).ConnectionType
                    End If
                Next
                Return String.Empty
            End Get

        End Property

        ''' <summary>
        ''' Returns 0 when no entry matches, a value no ConnectionType holds by default, since
        ''' ApplicationID starts at 1.
        ''' </summary>
        Public ReadOnly Property GetApplicationType(ByVal InternalName As String) As Integer
            Get
                For i As Integer = 0 To mvrConnectionTypes.Length - 1
                    If mvrConnectionTypes(i).InternalName.ToUpperInvariant = InternalName.ToUpperInvariant Then
                        Return mvrConnectionTypes(i).ApplicationID
                    End If
                Next
                Return 0
            End Get

        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return mvrConnectionTypes.Length
            End Get
        End Property


        ''' <summary>
        ''' Case-sensitive match on the display name in which the first match wins, so later entries
        ''' with the same name cannot be reached this way.
        ''' </summary>
        Public ReadOnly Property ConnectionTypeByDisplayName(ByVal ConnectionTypeName As String) As ConnectionType
            Get
                For i As Integer = 0 To mvrConnectionTypes.Length - 1
                    If mvrConnectionTypes(i).ConnectionTypeName = ConnectionTypeName Then
                        Return mvrConnectionTypes(i)
                    End If
                Next
                Return Nothing
            End Get

        End Property

        ''' <summary>
        ''' Returns Nothing rather than an internal name when no display name matches exactly.
        ''' </summary>
        Public ReadOnly Property InternalNameByName(ByVal ConnectionName As String) As String
            Get
                For i As Integer = 0 To mvrConnectionTypes.Length - 1
                    If mvrConnectionTypes(i).ConnectionTypeName = ConnectionName Then
                        Return mvrConnectionTypes(i).InternalName
                    End If
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Grows the array by one and appends at the end. No duplicate check is made, so adding an
        ''' existing internal name leaves the earlier entry winning every lookup.
        ''' </summary>
        Public Sub AddConnectionType(ByVal Connection As ConnectionType)
            Dim curLen As Integer = mvrConnectionTypes.Length
            ReDim Preserve Me.mvrConnectionTypes(curLen)
            mvrConnectionTypes(curLen) = Connection
        End Sub

        ''' <summary>
        ''' Rebuilds the array from entries whose InternalName differs case-sensitively from the
        ''' argument, so every matching entry is removed. When every entry matches, newLog stays
        ''' Nothing and the array is left as it was, so this method never empties the set.
        ''' </summary>
        Public Sub DeleteConnectionType(internalName As String)
            Dim counter As Integer
            Dim newLog As ConnectionType()
            newLog = Nothing
            counter = 0
            For i As Integer = 0 To mvrConnectionTypes.Length - 1
                If mvrConnectionTypes(i).InternalName <> internalName Then
                    ReDim Preserve newLog(counter)
                    newLog(counter) = mvrConnectionTypes(i)
                    counter = counter + 1
                End If
            Next
            If newLog Is Nothing Then

            Else
                If newLog.Length > 0 Then mvrConnectionTypes = newLog
            End If


        End Sub
    End Class


    ''' <summary>
    ''' One connection-line style as held in the XML file. The field initialisers below are the
    ''' values an entry keeps for any element its XML omits.
    ''' </summary>
    <Microsoft.VisualBasic.ComClass("BB019214-F5A7-4368-8BED-3B85429D825E", "4194DAA4-7074-4A08-95DB-4227C173A93B", "2FDE801D-1208-400D-9CD2-371A8898893A")> Public Class ConnectionType
        Public Const ClassId As String = "BB019214-F5A7-4368-8BED-3B85429D825E"
        Public Const InterfaceId As String = "4194DAA4-7074-4A08-95DB-4227C173A93B"
        Public Const EventsId As String = "2FDE801D-1208-400D-9CD2-371A8898893A"

        Private mvarConnectionTypename As String = String.Empty
        Private mvarConnectionType As String = "Pressure"
        Private mvarLayer As String = "0"
        ''' <summary>
        ''' Holds either ByLayer/ByBlock or a packed OLE RGB number as text; the default 255 decodes
        ''' to pure red in LineColor.
        ''' </summary>
        Private mvrLineColor As String = "255"
        Private mvarConnLinePattern As String = "ByLayer"
        Private mvarInternalName As String = String.Empty
        Private mvrLineWeight As String = "0.2"
        ''' <summary>
        ''' Visual Basic's implicit conversion stores the integer 1 as the text "1".
        ''' </summary>
        Private mvrLineTypeScale As String = 1
        Private mvrAppId As Integer = 1
        Private mvrIsISOChecked As Boolean = True
        Private mvrPhysicalConnectionType As String = "Pipe"
        Public Property ConnectionTypeName() As String
            Get
                Return mvarConnectionTypename
            End Get
            Set(ByVal value As String)
                mvarConnectionTypename = value
            End Set
        End Property

        Public Property ConnectionType() As String
            Get
                Return mvarConnectionType
            End Get
            Set(ByVal value As String)
                mvarConnectionType = value
            End Set
        End Property

        Public Property Layer() As String
            Get
                Return mvarLayer
            End Get
            Set(ByVal value As String)
                mvarLayer = value
            End Set
        End Property

        Public Property LineColor() As Integer
            Get
                ' ByLayer or ByBlock, in any case, read as 255. Any other text is parsed with
                ' CInt, split into red, green and blue by GetRGB, and turned into an AutoCAD Color
                ' whose ColorIndex is returned. Example: "255" gives red 255, green 0, blue 0.
                ' Text that is neither a keyword nor a number makes CInt throw.
                If mvrLineColor.ToUpperInvariant = "BYLAYER" Or mvrLineColor.ToUpperInvariant = "BYBLOCK" Then
                    Return 255
                Else
                    Dim num As Integer
                    num = CInt(mvrLineColor)
                    Dim red As Byte = CType(ConnectionConfig.GetRGB(num, 1), Byte)
                    ' Each of these assignments rewrites the stored text with the parsed integer's
                    ' text, so a stored "255.0" becomes "255" after a read.
                    mvrLineColor = num
                    Dim green As Byte = CType(ConnectionConfig.GetRGB(num, 2), Byte)
                    mvrLineColor = num
                    Dim blue As Byte = CType(ConnectionConfig.GetRGB(num, 3), Byte)
                    mvrLineColor = num
                    Dim Col As Autodesk.AutoCAD.Colors.Color
                    Col = Autodesk.AutoCAD.Colors.Color.FromRgb(red, green, blue)
                    Return Col.ColorIndex
                End If
            End Get
            Set(ByVal value As Integer)
                ' Stores the colour index as packed RGB digits, so ConnectionLineColor then returns
                ' that packed number as text.
                mvrLineColor = ColorTranslator.ToOle(Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(value)).ColorValue)
            End Set
        End Property
        Public Property ConnectionLineColor() As String
            Get
                Return mvrLineColor
            End Get
            Set(ByVal value As String)
                mvrLineColor = value
            End Set
        End Property
        Public Property LinePattern() As String
            Get
                ' Every read, including reads XmlSerializer makes while saving, first passes the
                ' stored pattern to CUtility.CheckNLoadLineType.
                CUtility.CheckNLoadLineType(mvarConnLinePattern)
                Return mvarConnLinePattern
            End Get
            Set(ByVal value As String)
                mvarConnLinePattern = value
            End Set
        End Property

        Public Property LineWeight() As String
            Get
                Return mvrLineWeight
            End Get
            Set(ByVal value As String)
                mvrLineWeight = value
            End Set
        End Property

        Public Property LineTypeScale() As String
            Get
                Return mvrLineTypeScale
            End Get
            Set(ByVal value As String)
                mvrLineTypeScale = value
            End Set
        End Property

        Public Property ApplicationID() As Integer
            Get
                Return mvrAppId
            End Get
            Set(ByVal value As Integer)
                mvrAppId = value
            End Set
        End Property

        Public Property InternalName() As String
            Get
                ' A blank stored name is replaced on read by the name derived from
                ' ConnectionTypeName, so an entry whose XML omits InternalName still matches
                ' lookups. For example, display name "Serbatoio" matches ConnectionExists("Tank").
                ' Since the serializer reads this getter, the derived name is written into the
                ' file on the next save.
                If mvarInternalName = "" Then
                    Return GetInternalNameIfBlank(ConnectionTypeName)
                Else
                    Return mvarInternalName
                End If
            End Get
            Set(ByVal value As String)
                mvarInternalName = value
            End Set
        End Property

        Public Property PhysicalConnectionType() As String
            Get
                Return mvrPhysicalConnectionType
            End Get
            Set(ByVal value As String)
                mvrPhysicalConnectionType = value
            End Set
        End Property

        Public Property IsISOChecked() As Boolean
            Get
                ' Only the six built-in internal names can report True, compared
                ' case-insensitively and including names derived from the display name. Any other
                ' type always reads False.
                If Me.InternalName.ToUpperInvariant = "PRESSURE" Or
                    Me.InternalName.ToUpperInvariant = "TANK" Or
                    Me.InternalName.ToUpperInvariant = "PILOT" Or
                Me.InternalName.ToUpperInvariant = "DRAIN" Or
                Me.InternalName.ToUpperInvariant = "SUCTION" Or
                Me.InternalName.ToUpperInvariant = "WORKING" Then
                    Return mvrIsISOChecked
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                ' For any other type the stored flag is forced to False, so an entry later renamed
                ' to a built-in internal name starts unchecked.
                If Me.InternalName.ToUpperInvariant = "PRESSURE" Or
                    Me.InternalName.ToUpperInvariant = "TANK" Or
                    Me.InternalName.ToUpperInvariant = "PILOT" Or
                    Me.InternalName.ToUpperInvariant = "DRAIN" Or
                    Me.InternalName.ToUpperInvariant = "SUCTION" Or
                    Me.InternalName.ToUpperInvariant = "WORKING" Then
                    mvrIsISOChecked = value
                Else
                    mvrIsISOChecked = False
                End If
            End Set
        End Property
    End Class
End Class
