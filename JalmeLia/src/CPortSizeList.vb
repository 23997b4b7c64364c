''' <summary>
''' Holds a list of port-size records as a set of parallel arrays, one per field, where slot k of
''' every array belongs to the same record. Records occupy slots 1 through Count, and slot 0 is
''' never a record. AddItem grows all arrays by one and selects the new slot. Each field property
''' then reads or writes that field of whichever record Index selects, so callers add a record, fill
''' it, and may later re-select by setting Index. SortAscOnFlow reorders whole records by
''' pressure-line flow, and the default property DefaultPortIndex finds the first record whose flow
''' limit covers a requested flow.
''' </summary>
<System.Runtime.InteropServices.ProgId("CPortSizeList_NET.CPortSizeList")> Public Class CPortSizeList
	'local variable(s) to hold property value(s)
	Private mvarCount As Integer 'the Count property for referential purposes
	Private mvarIndex As Integer 'what item in the collection is selected
	'local copies for each property
	Private mvarID() As Integer
	Private mvarPortSize() As String
	Private mvarDescription() As String
	Private mvarPortType() As String
	''' <summary>
	''' Numeric limits are stored as text and only converted with CDbl when sorting or searching, so
	''' a value CDbl cannot parse fails there rather than when it is stored.
	''' </summary>
	Private mvarMaxPressurePSI() As String
	Private mvarPressureMaxFlowGPM() As String
	Private mvarReturnMaxFlowGPM() As String
	Private mvarCavityFootprintName() As String
	Private mvarMounting() As String
	Private mvarNominalID() As String
	Private mvarWithOring() As Boolean
	Private mvarWithThroughBoltHoles() As Boolean

    ''' <summary>
    ''' The upper bound becomes the new Count: with Count 2 the bounds go from 0..2 to 0..3 and the
    ''' new empty record is slot 3. Preserve keeps existing records, and setting mvarIndex here is
    ''' what makes the following property sets fill the new record.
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

    ''' <summary>
    ''' Like every field property below, this acts on the record selected by mvarIndex, which is the
    ''' record last added or last chosen through Index.
    ''' </summary>
    Public Property WithThroughBoltHoles() As Boolean
        Get
            WithThroughBoltHoles = mvarWithThroughBoltHoles(mvarIndex)
        End Get
        Set(ByVal Value As Boolean)
            mvarWithThroughBoltHoles(mvarIndex) = Value
        End Set
    End Property

    Public Property WithOring() As Boolean
        Get
            WithOring = mvarWithOring(mvarIndex)
        End Get
        Set(ByVal Value As Boolean)
            mvarWithOring(mvarIndex) = Value
        End Set
    End Property

    Public Property NominalID() As String
        Get
            NominalID = mvarNominalID(mvarIndex)
        End Get
        Set(ByVal Value As String)
            mvarNominalID(mvarIndex) = Value
        End Set
    End Property

    Public Property Mounting() As String
        Get
            Mounting = mvarMounting(mvarIndex)
        End Get
        Set(ByVal Value As String)
            mvarMounting(mvarIndex) = Value
        End Set
    End Property

    Public Property CavityFootprintName() As String
        Get
            CavityFootprintName = mvarCavityFootprintName(mvarIndex)
        End Get
        Set(ByVal Value As String)
            mvarCavityFootprintName(mvarIndex) = Value
        End Set
    End Property

    Public Property ReturnMaxFlowGPM() As String
        Get
            ReturnMaxFlowGPM = mvarReturnMaxFlowGPM(mvarIndex)
        End Get
        Set(ByVal Value As String)
            mvarReturnMaxFlowGPM(mvarIndex) = Value
        End Set
    End Property

    Public Property PressureMaxFlowGPM() As String
        Get
            PressureMaxFlowGPM = mvarPressureMaxFlowGPM(mvarIndex)
        End Get
        Set(ByVal Value As String)
            mvarPressureMaxFlowGPM(mvarIndex) = Value
        End Set
    End Property

    Public Property MaxPressurePSI() As String
        Get
            MaxPressurePSI = mvarMaxPressurePSI(mvarIndex)
        End Get
        Set(ByVal Value As String)
            mvarMaxPressurePSI(mvarIndex) = Value
        End Set
    End Property

    Public Property PortType() As String
        Get
            PortType = mvarPortType(mvarIndex)
        End Get
        Set(ByVal Value As String)
            mvarPortType(mvarIndex) = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = mvarDescription(mvarIndex)
        End Get
        Set(ByVal Value As String)
            mvarDescription(mvarIndex) = Value
        End Set
    End Property

    Public Property PortSize() As String
        Get
            PortSize = mvarPortSize(mvarIndex)
        End Get
        Set(ByVal Value As String)
            mvarPortSize(mvarIndex) = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            ID = mvarID(mvarIndex)
        End Get
        Set(ByVal Value As Integer)
            mvarID(mvarIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this is not range-checked, so a value below 0 or above Count makes the next field
    ''' access throw IndexOutOfRangeException.
    ''' </summary>
    Public Property Index() As Integer
        Get
            Index = mvarIndex
        End Get
        Set(ByVal Value As Integer)
            mvarIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of records added; the arrays hold Count + 1 slots because slot 0 is not a record.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Count = mvarCount
        End Get
    End Property

    ''' <summary>
    ''' Starts with Count 0 and one unused slot in the arrays sized here. The other record arrays
    ''' are created by the first AddItem, because ReDim Preserve allocates an array when none
    ''' exists.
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
    ''' Exchange sort, ascending by PressureMaxFlowGPM over slots 1..Count, in which each outer pass
    ''' leaves the smallest remaining value at slot i. For flows 10, 5, 20, the first pass swaps
    ''' slots 1 and 2 to give 5, 10, 20, and no later comparison swaps. The order of equal values
    ''' can still change through other swaps. mvarIndex is not adjusted, so afterwards it selects
    ''' whichever record moved into that slot.
    ''' </summary>
    Public Sub SortAscOnFlow()
        Dim i As Integer
        Dim j As Integer
        Dim TempID As Integer
        Dim TempString As String
        Dim TempBool As Boolean
        For i = 1 To mvarCount
            For j = i + 1 To mvarCount
                ' CDbl throws InvalidCastException on text it cannot parse, which stops the sort
                ' partway with some records already swapped.
                If CDbl(mvarPressureMaxFlowGPM(i)) > CDbl(mvarPressureMaxFlowGPM(j)) Then
                    TempString = String.Empty
                    TempID = 0
                    ' All fields are swapped together so each record stays intact.
                    TempID = mvarID(i)
                    mvarID(i) = mvarID(j)
                    mvarID(j) = TempID
                    TempString = mvarPortSize(i)
                    mvarPortSize(i) = mvarPortSize(j)
                    mvarPortSize(j) = TempString
                    TempString = mvarDescription(i)
                    mvarDescription(i) = mvarDescription(j)
                    mvarDescription(j) = TempString
                    TempString = mvarPortType(i)
                    mvarPortType(i) = mvarPortType(j)
                    mvarPortType(j) = TempString
                    TempString = mvarMaxPressurePSI(i)
                    mvarMaxPressurePSI(i) = mvarMaxPressurePSI(j)
                    mvarMaxPressurePSI(j) = TempString
                    TempString = mvarPressureMaxFlowGPM(i)
                    mvarPressureMaxFlowGPM(i) = mvarPressureMaxFlowGPM(j)
                    mvarPressureMaxFlowGPM(j) = TempString
                    TempString = mvarReturnMaxFlowGPM(i)
                    mvarReturnMaxFlowGPM(i) = mvarReturnMaxFlowGPM(j)
                    mvarReturnMaxFlowGPM(j) = TempString
                    TempString = mvarCavityFootprintName(i)
                    mvarCavityFootprintName(i) = mvarCavityFootprintName(j)
                    mvarCavityFootprintName(j) = TempString
                    TempString = mvarMounting(i)
                    mvarMounting(i) = mvarMounting(j)
                    mvarMounting(j) = TempString
                    TempString = mvarNominalID(i)
                    mvarNominalID(i) = mvarNominalID(j)
                    mvarNominalID(j) = TempString
                    TempBool = mvarWithOring(i)
                    mvarWithOring(i) = mvarWithOring(j)
                    mvarWithOring(j) = TempBool
                    TempBool = mvarWithThroughBoltHoles(i)
                    mvarWithThroughBoltHoles(i) = mvarWithThroughBoltHoles(j)
                    mvarWithThroughBoltHoles(j) = TempBool
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Returns the first slot whose pressure-line limit (Pressureline True) or return-line limit
    ''' (False) is at least Flow. It returns 0 when no slot qualifies or the list is empty, because
    ''' the result is then never assigned. After SortAscOnFlow, the pressure-line search gives the
    ''' smallest sufficient limit: with limits 5, 10, 20, a flow of 8 gives 2 and a flow of 25 gives
    ''' 0. That sort does not order the return-line column, so a return-line match need not be the
    ''' smallest.
    ''' </summary>
    Default Public ReadOnly Property DefaultPortIndex(ByVal Pressureline As Boolean, ByVal Flow As Double) As Integer
        Get

            For i As Integer = 1 To mvarCount
                If Pressureline Then
                    ' Using >= means a limit exactly equal to Flow is accepted.
                    If CDbl(mvarPressureMaxFlowGPM(i)) >= Flow Then
                        DefaultPortIndex = i
                        Exit For
                    End If
                Else
                    If CDbl(mvarReturnMaxFlowGPM(i)) >= Flow Then
                        DefaultPortIndex = i
                        Exit For
                    End If
                End If
            Next
        End Get
    End Property
End Class
