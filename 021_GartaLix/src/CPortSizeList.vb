''' <summary>
''' Parallel arrays hold one port row per slot. Rows are numbered 1 to Count and slot 0 is never
''' filled, so every array is sized Count + 1. The properties below read and write the row selected
''' by Index.
''' </summary>
Friend Class CPortSizeList
    Private mvarCount As Integer
    Private mvarIndex As Integer
    Private mvarID() As Integer
    Private mvarPortSize() As String
    Private mvarDescription() As String
    Private mvarPortType() As String
    Private mvarMaxPressurePSI() As String
    Private mvarPressureMaxFlowGPM() As String
    Private mvarReturnMaxFlowGPM() As String
    Private mvarCavityFootprintName() As String
    Private mvarMounting() As String
    Private mvarNominalID() As String
    Private mvarWithOring() As Boolean
    Private mvarWithThroughBoltHoles() As Boolean
    ''' <summary>
    ''' Appends an empty row and selects it, so the property sets that follow fill the new row.
    ''' Preserve keeps the earlier rows. Every array is resized here so each one always has Count +
    ''' 1 slots.
    ''' </summary>
    Friend Sub AddItem()
        mvarCount = mvarCount + 1
        mvarIndex = mvarCount
        ReDim Preserve mvarID(mvarCount)
        ReDim Preserve mvarPortSize(mvarCount)
        ReDim Preserve mvarDescription(mvarCount)
        ReDim Preserve mvarPortType(mvarCount)
        ReDim Preserve mvarMaxPressurePSI(mvarCount)
        ReDim Preserve mvarPressureMaxFlowGPM(mvarCount)
        ReDim Preserve mvarReturnMaxFlowGPM(mvarCount)
        ReDim Preserve mvarCavityFootprintName(mvarCount)
        ReDim Preserve mvarMounting(mvarCount)
        ReDim Preserve mvarNominalID(mvarCount)
        ReDim Preserve mvarWithOring(mvarCount)
        ReDim Preserve mvarWithThroughBoltHoles(mvarCount)
    End Sub
    Public Property WithThroughBoltHoles() As Boolean
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.WithThroughBoltHoles
            WithThroughBoltHoles = mvarWithThroughBoltHoles(mvarIndex)
        End Get
        Set(ByVal vData As Boolean)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.WithThroughBoltHoles = 5
            mvarWithThroughBoltHoles(mvarIndex) = vData
        End Set
    End Property
    Public Property WithOring() As Boolean
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.WithOring
            WithOring = mvarWithOring(mvarIndex)
        End Get
        Set(ByVal vData As Boolean)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.WithOring = 5
            mvarWithOring(mvarIndex) = vData
        End Set
    End Property
    Public Property NominalID() As String
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.NominalID
            NominalID = mvarNominalID(mvarIndex)
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.NominalID = 5
            mvarNominalID(mvarIndex) = vData
        End Set
    End Property
    Public Property Mounting() As String
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.Mounting
            Mounting = mvarMounting(mvarIndex)
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.Mounting = 5
            mvarMounting(mvarIndex) = vData
        End Set
    End Property
    Public Property CavityFootprintName() As String
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.CavityFootprintName
            CavityFootprintName = mvarCavityFootprintName(mvarIndex)
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.CavityFootprintName = 5
            mvarCavityFootprintName(mvarIndex) = vData
        End Set
    End Property

    Public Property ReturnMaxFlowGPM() As String
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.ReturnMaxFlowGPM
            ReturnMaxFlowGPM = mvarReturnMaxFlowGPM(mvarIndex)
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.ReturnMaxFlowGPM = 5
            mvarReturnMaxFlowGPM(mvarIndex) = vData
        End Set
    End Property

    Public Property PressureMaxFlowGPM() As String
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.PressureMaxFlowGPM
            PressureMaxFlowGPM = mvarPressureMaxFlowGPM(mvarIndex)
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.PressureMaxFlowGPM = 5
            mvarPressureMaxFlowGPM(mvarIndex) = vData
        End Set
    End Property

    Public Property MaxPressurePSI() As String
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.MaxPressurePSI
            MaxPressurePSI = mvarMaxPressurePSI(mvarIndex)
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.MaxPressurePSI = 5
            mvarMaxPressurePSI(mvarIndex) = vData
        End Set
    End Property

    Public Property PortType() As String
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.PortType
            PortType = mvarPortType(mvarIndex)
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.PortType = 5
            mvarPortType(mvarIndex) = vData
        End Set
    End Property
    Public Property Description() As String
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.Description
            Description = mvarDescription(mvarIndex)
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.Description = 5
            mvarDescription(mvarIndex) = vData
        End Set
    End Property
    Public Property PortSize() As String
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.PortSize
            PortSize = mvarPortSize(mvarIndex)
        End Get
        Set(ByVal vData As String)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.PortSize = 5
            mvarPortSize(mvarIndex) = vData
        End Set
    End Property
    Public Property ID() As Integer
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.ID
            ID = mvarID(mvarIndex)
        End Get
        Set(ByVal vData As Integer)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.ID = 5
            mvarID(mvarIndex) = vData
        End Set
    End Property
    ''' <summary>
    ''' Selects the row the other properties act on. The value is not range-checked: outside 0 to
    ''' Count the next property access throws IndexOutOfRangeException. The value 0 addresses the
    ''' unused slot.
    ''' </summary>
    Public Property Index() As Integer
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.Index
            Index = mvarIndex
        End Get
        Set(ByVal vData As Integer)
            'used when assigning a value to the property, on the left 
            'side of an assignment.
            'Syntax: X.Index = 5
            mvarIndex = vData
        End Set
    End Property
    ''' <summary>
    ''' Count is also the highest valid row number, because rows start at 1.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            'used when retrieving value of a property, on the right 
            'side of an assignment.
            'Syntax: Debug.Print X.Count
            Count = mvarCount
        End Get
    End Property
    ''' <summary>
    ''' Starts every array with only the unused slot 0, so an empty list has Count 0 and the loops
    ''' below run zero times.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCount = 0
        ReDim mvarID(mvarCount)
        ReDim mvarPortSize(mvarCount)
        ReDim mvarDescription(mvarCount)
        ReDim mvarPortType(mvarCount)
        ReDim mvarMaxPressurePSI(mvarCount)
        ReDim mvarPressureMaxFlowGPM(mvarCount)
        ReDim mvarReturnMaxFlowGPM(mvarCount)
        ReDim mvarCavityFootprintName(mvarCount)
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Exchange sort over rows 1 to Count on PressureMaxFlowGPM, smallest first. It takes O(n
    ''' squared) comparisons and is not stable for equal flows.
    ''' </summary>
    Public Sub SortAscOnFlow()
        Dim I As Integer
        Dim SavI As Integer
        Dim J As Integer
        Dim SavS As String
        Dim SavB As Boolean


        For I = 1 To mvarCount
            For J = I + 1 To mvarCount
                ' Compares numerically rather than as text. As text "10" sorts before "9"; as
                ' numbers 9 comes first. CDbl uses the current culture and throws
                ' InvalidCastException on a blank or non-numeric value.
                If CDbl(mvarPressureMaxFlowGPM(I)) > CDbl(mvarPressureMaxFlowGPM(J)) Then
                    SavS = ""
                    SavI = 0
                    ' Each field of the row is swapped through SavI or SavS so the row's values
                    ' stay together.
                    SavI = mvarID(I)
                    mvarID(I) = mvarID(J)
                    mvarID(J) = SavI
                    SavS = mvarPortSize(I)
                    mvarPortSize(I) = mvarPortSize(J)
                    mvarPortSize(J) = SavS
                    SavS = mvarDescription(I)
                    mvarDescription(I) = mvarDescription(J)
                    mvarDescription(J) = SavS
                    SavS = mvarPortType(I)
                    mvarPortType(I) = mvarPortType(J)
                    mvarPortType(J) = SavS
                    SavS = mvarMaxPressurePSI(I)
                    mvarMaxPressurePSI(I) = mvarMaxPressurePSI(J)
                    mvarMaxPressurePSI(J) = SavS
                    SavS = mvarPressureMaxFlowGPM(I)
                    mvarPressureMaxFlowGPM(I) = mvarPressureMaxFlowGPM(J)
                    mvarPressureMaxFlowGPM(J) = SavS
                    SavS = mvarReturnMaxFlowGPM(I)
                    mvarReturnMaxFlowGPM(I) = mvarReturnMaxFlowGPM(J)
                    mvarReturnMaxFlowGPM(J) = SavS
                    SavS = mvarCavityFootprintName(I)
                    mvarCavityFootprintName(I) = mvarCavityFootprintName(J)
                    mvarCavityFootprintName(J) = SavS
                    SavS = mvarMounting(I)
                    mvarMounting(I) = mvarMounting(J)
                    mvarMounting(J) = SavS
                    SavS = mvarNominalID(I)
                    mvarNominalID(I) = mvarNominalID(J)
                    mvarNominalID(J) = SavS
                    SavB = mvarWithOring(I)
                    mvarWithOring(I) = mvarWithOring(J)
                    mvarWithOring(J) = SavB
                    SavB = mvarWithThroughBoltHoles(I)
                    mvarWithThroughBoltHoles(I) = mvarWithThroughBoltHoles(J)
                    mvarWithThroughBoltHoles(J) = SavB
                End If

            Next
        Next

    End Sub
    ''' <summary>
    ''' Default property, so list(True, 10.5) calls it. Returns the first row, in current order,
    ''' whose maximum flow is at least Flow. It checks pressure-line flow when Pressureline is True
    ''' and return-line flow otherwise. Returns 0 when the list is empty or no row is large enough.
    ''' </summary>
    Default Public ReadOnly Property DefaultPortIndex(ByVal Pressureline As Boolean, ByVal Flow As Double) As Integer
        Get
            Dim I As Integer


            ' Scanning from row 1 gives the smallest adequate pressure port only after
            ' SortAscOnFlow. For example, with pressure flows 5, 12 and 20 and Flow 10, the result
            ' is 2.
            For I = 1 To mvarCount
                If Pressureline Then
                    ' The stored text is converted to Double for the comparison. Text that is not
                    ' numeric throws InvalidCastException.
                    If mvarPressureMaxFlowGPM(I) >= Flow Then
                        DefaultPortIndex = I

                        Exit For
                    End If
                Else
                    If mvarReturnMaxFlowGPM(I) >= Flow Then
                        DefaultPortIndex = I

                        Exit For
                    End If
                End If
            Next


        End Get
    End Property

End Class
