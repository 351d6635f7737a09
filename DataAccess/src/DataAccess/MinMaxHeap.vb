Namespace DataAccess
''' <summary>
''' Heap that gives fast access to the lowest and the second lowest priority added.
''' </summary>
Friend Class MinMaxHeap(Of T)
    ''' <summary>
    ''' Interval heap: slots 2k and 2k+1 form one node, even slots hold a min-heap, and odd slots a
    ''' max-heap. Slot 0 is the smallest priority; once Count &gt;= 2, slot 1 is the largest.
    ''' </summary>
    Private Const DEFAULT_CAPACITY As Integer = 64

    Private values As T()
    Private priorities As Double()
    Private _count As Integer
    Private _capacity As Integer

    ''' Constructor
    Friend Sub New()
        Me.New(DEFAULT_CAPACITY)
    End Sub

    ''' Constructor
    ''' <param name="capacity">space to reserve for the heap. If it contains more
    ''' elements than the capacity, the capacity will automatically be increased.</param>
    Friend Sub New(ByVal capacity As Integer)
        ' Arrays grow by doubling in Insert, for example 64 slots to 128. The old entries are
        ' copied over.
        values = New T(capacity - 1) {}
        priorities = New Double(capacity - 1) {}
        Me.Capacity = capacity
        Count = 0
    End Sub

    ''' current size of the heap
    Friend Property Count() As Integer
        Get
            Return _count
        End Get
        Private Set(value As Integer)
            _count = value
        End Set
    End Property

    ''' maximum size of the heap
    Friend Property Capacity() As Integer
        Get
            Return _capacity
        End Get
        Private Set(value As Integer)
            _capacity = value
        End Set
    End Property

    ''' object with the smallest priority
    Friend ReadOnly Property MinItem() As T
        Get
            ' An empty heap throws plain System.Exception from every accessor and remover.
            If (Count = 0) Then Throw New System.Exception()
            Return values(0)
        End Get
    End Property

    ''' object stored in the second position
    Friend ReadOnly Property SecondItem() As T
        Get
            ' With one item, "second" and min are the same entry.
            If (Count = 0) Then Throw New System.Exception()
            If (Count = 1) Then
                Return values(0)
            Else
                Return values(1)
            End If
        End Get
    End Property

    ''' smallest priority in heap
    Friend ReadOnly Property MinPriority() As Double
        Get
            If (Count = 0) Then Throw New System.Exception()
            Return priorities(0)
        End Get
    End Property

    ''' priority stored in the second position
    Friend ReadOnly Property SecondPriority() As Double
        Get
            If (Count = 0) Then Throw New System.Exception()
            If (Count = 1) Then
                Return priorities(0)
            Else
                Return priorities(1)
            End If
        End Get
    End Property

    ''' Add the object using the value in key for comparison order
    ''' <param name="key">the priority with which to order the object</param>
    ''' <param name="value">the object to store</param>
    Friend Sub Insert(ByVal key As Double, ByVal value As T)
        If (Count >= Capacity) Then
            ' Doubling happens before Count grows, so the write at Count - 1 is always in range.
            Capacity = System.Math.Max(Capacity * 2, 1)
            Dim temp1 As T() = New T(Capacity - 1) {}
            Array.Copy(values, temp1, values.Length)
            values = temp1
            Dim temp2 As Double() = New Double(Capacity - 1) {}
            Array.Copy(priorities, temp2, priorities.Length)
            priorities = temp2
        End If
        Count += 1
        values(Count - 1) = value
        priorities(Count - 1) = key
        SiftInserted()
    End Sub

    ''' remove the minimum object, without returning it
    Friend Sub RemoveMin()
        If (Count = 0) Then
            Throw New System.Exception()
        End If
        Count -= 1
        ' The last entry fills the root and sinks. Clearing its old slot drops the heap's
        ' reference to the value.
        values(0) = values(Count)
        priorities(0) = priorities(Count)
        values(Count) = Nothing
        SiftDownMin(0)
    End Sub

    ''' set the smallest object to value, and resort the heap
    ''' <param name="key">the priority value of value; the object will sort to this position</param>
    ''' <param name="value">the object to store</param>
    Friend Sub ReplaceMin(ByVal key As Double, ByVal value As T)
        If (Count = 0) Then
            Throw New System.Exception()
        End If
        values(0) = value
        priorities(0) = key
        ' If the new key is above the current maximum, it swaps into slot 1 first. The old maximum
        ' then sinks through the min side.
        If (Count > 1) Then
            If (priorities(1) < key) Then
                Swap(0, 1)
            End If
            SiftDownMin(0)
        End If
    End Sub

    ''' remove the object in the second position, replacing it by the last object, which is resorted
    Friend Sub RemoveSecond()
        If (Count = 0) Then
            Throw New System.Exception()
        End If
        If (Count = 1) Then
            RemoveMin()
        Else
            Count -= 1
            values(1) = values(Count)
            priorities(1) = priorities(Count)
            values(Count) = Nothing
            ' Slot 1 is refilled from the end and sifted down the max side, which removes the
            ' largest priority.
            SiftDownMax(1)
        End If
    End Sub

    ''' set the object in the second position to value, and resort the heap
    Friend Sub ReplaceSecond(ByVal key As Double, ByVal value As T)
        If (Count = 0) Then
            Throw New System.Exception()
        End If
        If (Count = 1) Then
            ReplaceMin(key, value)
        Else
            values(1) = value
            priorities(1) = key
            ' A key below the minimum belongs in slot 0, so the two swap before the max side is
            ' sifted.
            If (key < priorities(0)) Then
                Swap(0, 1)
            End If
            SiftDownMax(1)
        End If
    End Sub

    Private Function Swap(ByVal i As Integer, ByVal j As Integer) As Integer
        Dim o As T = values(j)
        Dim tempKey As Double = priorities(j)
        values(j) = values(i)
        priorities(j) = priorities(i)
        values(i) = o
        priorities(i) = tempKey
        ' Returns j so callers can keep following the moved entry.
        Return j
    End Function

    Private Sub SiftInserted()
        Dim index As Integer = Count - 1
        If (index = 0) Then
            ' a single object is already in place
        ElseIf (index = 1) Then
            ' The second item pairs with the first. The smaller goes to slot 0.
            If (priorities(index) < priorities(index - 1)) Then Swap(index, index - 1)
        ElseIf (index Mod 2 = 1) Then
            ' An odd index shares a node with index - 1. If it is smaller, it takes the min slot
            ' and may rise on the min side.
            Dim parent As Integer = (index \ 2 - 1) Or 1
            If (priorities(index) < priorities(index - 1)) Then
                index = Swap(index, index - 1)
                If (priorities(index) < priorities(parent - 1)) Then
                    index = Swap(index, parent - 1)
                    SiftUpMin(index)
                End If
            Else
                If (priorities(index) > priorities(parent)) Then
                    index = Swap(index, parent)
                    SiftUpMax(index)
                End If
            End If
        Else
            ' An even index is alone in its node, so it is checked against both the max and the
            ' min of the parent.
            Dim parent As Integer = (index \ 2 - 1) Or 1
            If (priorities(index) > priorities(parent)) Then
                index = Swap(index, parent)
                SiftUpMax(index)
            ElseIf (priorities(index) < priorities(parent - 1)) Then
                index = Swap(index, parent - 1)
                SiftUpMin(index)
            End If
        End If
    End Sub

    Private Sub SiftUpMin(ByVal index As Integer)
        ' And -2 gives the min slot of the parent node. For example, index 6 gives 2, and index 2
        ' or 3 gives 0. At the root it goes negative and the loop ends.
        Dim parent As Integer = (index \ 2 - 1) And -2
        Do While (parent >= 0) AndAlso (priorities(index) < priorities(parent))
            Swap(index, parent)
            index = parent
            parent = (index \ 2 - 1) And -2
        Loop
    End Sub

    Private Sub SiftUpMax(ByVal index As Integer)
        ' Or 1 gives the parent's max slot. At index 1 it gives -1, which ends the loop.
        Dim parent As Integer = (index \ 2 - 1) Or 1
        Do While (parent >= 0) AndAlso (priorities(index) > priorities(parent))
            Swap(index, parent)
            index = parent
            parent = (index \ 2 - 1) Or 1
        Loop
    End Sub

    Private Sub SiftDownMin(ByVal index As Integer)
        ' Min slots of the two child nodes are child and child + 2. For example, index 0 has
        ' children 2 and 4.
        Dim child As Integer = index * 2 + 2
        Do While (child < Count)
            If ((child + 2 < Count) AndAlso (priorities(child + 2) < priorities(child))) Then child += 2
            If (priorities(child) < priorities(index)) Then
                Swap(index, child)
                ' After moving down, the entry must still not exceed the max slot of its node.
                ' Otherwise the pair swaps.
                If ((child + 1 < Count) AndAlso (priorities(child + 1) < priorities(child))) Then
                    Swap(child, child + 1)
                End If
            Else
                Return
            End If
            index = child
            child = index * 2 + 2
        Loop
    End Sub

    Private Sub SiftDownMax(ByVal index As Integer)
        ' Max slots of the child nodes are child and child + 2. A child node with one entry holds
        ' it in its min slot, child - 1.
        Dim child As Integer = index * 2 + 1
        Do While (child <= Count)
            ' child = Count means the first child node holds only slot child - 1.
            If (child = Count) Then
                If (priorities(child - 1) > priorities(index)) Then Swap(index, child - 1)
                Return
            End If
            ' The second child node holds only its min slot, child + 1. That entry is compared
            ' instead of a max slot.
            If (child + 2 = Count) Then
                If (priorities(child + 1) > priorities(child)) Then
                    If (priorities(child + 1) > priorities(index)) Then
                        Swap(index, child + 1)
                    End If
                    Return
                End If
            ElseIf (child + 2 < Count) Then
                If (priorities(child + 2) > priorities(child)) Then child += 2
            End If
            If (priorities(child) > priorities(index)) Then
                Swap(index, child)
                ' Keeps min <= max inside the node the entry moved into.
                If (priorities(child - 1) > priorities(child)) Then Swap(child, child - 1)
            Else
                Return
            End If
            index = child
            child = index * 2 + 1
        Loop
    End Sub
End Class
End Namespace
