Namespace DataAccess
'''<summary>
'''* Provides a simple min-priority queue with dynamic size.
'''</summary>
Friend Class MinHeap(Of T)
    ''' <summary>
    ''' initial array size
    ''' </summary>
    Private Shared DEFAULT_CAPACITY As Integer = 64

    ''' <summary>
    ''' Binary min-heap. The children of k are 2k+1 and 2k+2. Top is the lowest priority, and ties
    ''' come out in no set order.
    ''' </summary>
    Private values As T()
    Private priorities As Double()
    Private _count As Integer
    Private _capacity As Integer

    ''' <summary>
    ''' Initialize a new instance of the MinHeap class.
    ''' </summary>
    Friend Sub New()
        Me.New(DEFAULT_CAPACITY)
    End Sub

    ''' <summary>
    ''' Initialize a new instance of the MinHeap class.
    ''' </summary>
    ''' <param name="capacity">initial size</param>
    Friend Sub New(ByVal capacity As Integer)
        values = New T(capacity - 1) {}
        priorities = New Double(capacity - 1) {}
        Me.Capacity = capacity
        Count = 0
    End Sub

    Friend Property Count() As Integer
        Get
            Return _count
        End Get
        Private Set(ByVal value As Integer)
            _count = value
        End Set
    End Property

    Friend Property Capacity() As Integer
        Get
            Return _capacity
        End Get
        Private Set(ByVal value As Integer)
            _capacity = value
        End Set
    End Property

    ''' <summary>
    ''' Add an item to the queue
    ''' </summary>
    ''' <param name="priority">the order the item should have.  lower values have
    ''' higher priority, and will be first extracted from the array.
    ''' </param>
    ''' <param name="value">the item to add</param>
    Friend Sub Push(ByVal priority As Double, ByVal value As T)

        If (Count >= Capacity) Then
            ' Full arrays double, for example 64 to 128, and the old entries are copied.
            Capacity = System.Math.Max(Capacity * 2, 1)
            Dim new1 As T() = New T(Capacity - 1) {}
            Array.Copy(values, new1, values.Length)
            values = new1
            Dim new2 As Double() = New Double(Capacity - 1) {}
            Array.Copy(priorities, new2, priorities.Length)
            priorities = new2
        End If

        values(Count) = value
        priorities(Count) = priority
        ' swim uses only k and its parents, so Count can be raised after it. sink reads Count, so
        ' Pop lowers Count first.
        swim(Count)
        Count += 1
    End Sub


    ''' <summary>
    ''' Remove the head of the queue
    ''' </summary>
    Friend Sub Pop()
        If (Count = 0) Then
            Throw New System.Exception()
        End If
        Count -= 1
        values(0) = values(Count)
        priorities(0) = priorities(Count)
        ' Clears the reference left in the vacated slot.
        values(Count) = Nothing
        sink(0)
    End Sub

    ''' <summary>
    ''' Get the value at the head of the queue.
    ''' </summary>
    Friend ReadOnly Property Top() As T
        Get
            If (Count = 0) Then Throw New System.Exception()
            Return values(0)
        End Get
    End Property

    ''' <summary>
    ''' Get the priority of the item at the head of the queue.
    ''' </summary>
    Friend ReadOnly Property TopPriority() As Double
        Get
            If (Count = 0) Then Throw New System.Exception()
            Return priorities(0)
        End Get
    End Property


    Private Sub swim(ByVal k As Integer)
        Dim parent As Integer = (k - 1) \ 2

        ' At k = 0, (k - 1) \ 2 is 0, so the k <> 0 test must come first to stop the loop.
        Do While (k <> 0) AndAlso (priorities(k) < priorities(parent))
            Dim tempValue As T = values(parent)
            Dim tempPriority As Double = priorities(parent)
            values(parent) = values(k)
            priorities(parent) = priorities(k)
            values(k) = tempValue
            priorities(k) = tempPriority
            k = parent
            parent = (k - 1) \ 2
        Loop
    End Sub

    Private Sub sink(ByVal k As Integer)
        Dim child As Integer = 2 * k + 1

        Do While (child < Count)
            ' Picks the smaller child. On a tie, the left child is used.
            If ((child + 1 < Count) AndAlso (priorities(child) > priorities(child + 1))) Then
                child += 1
            End If

            If (priorities(k) > priorities(child)) Then
                Dim tempValue As T = values(k)
                Dim tempPriority As Double = priorities(k)
                values(k) = values(child)
                priorities(k) = priorities(child)
                values(child) = tempValue
                priorities(child) = tempPriority
            Else
                Return
            End If

            k = child
            child = 2 * k + 1
        Loop
    End Sub
End Class
End Namespace
