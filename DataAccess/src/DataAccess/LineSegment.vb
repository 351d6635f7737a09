' Models a straight segment between two MeasureTuple endpoints and measures its planar length from
' their First and Second values.
Namespace DataAccess
Friend Class LineSegment

    Protected _start As MeasureTuple
    Protected _end As MeasureTuple

    Friend Sub New()
    End Sub

    Friend Sub New(ByVal startPoint As MeasureTuple, ByVal endPoint As MeasureTuple)

        _start = startPoint
        _end = endPoint

    End Sub

    ''' <summary>
    ''' Builds both endpoints from plain X and Y values through the two-value MeasureTuple
    ''' constructor.
    ''' </summary>
    Friend Sub New(ByVal startX As Double, ByVal startY As Double, ByVal endX As Double, ByVal endY As Double)

        _start = New MeasureTuple(startX, startY)
        _end = New MeasureTuple(endX, endY)

    End Sub

    Friend Property Start() As MeasureTuple
        Get
            Return (_start)
        End Get
        Set(ByVal value As MeasureTuple)
            _start = value
        End Set
    End Property

    Friend Property [End]() As MeasureTuple
        Get
            Return (_end)
        End Get
        Set(ByVal value As MeasureTuple)
            _end = value
        End Set
    End Property

    ''' <summary>
    ''' Euclidean length with First taken as X and Second as Y; from (0, 0) to (3, 4) it is 5.
    ''' </summary>
    Friend ReadOnly Property Length() As Double
        Get
            Dim dx As Double = ([End].First - Start.First)
            Dim dy As Double = ([End].Second - Start.Second)

            Return (Math.Sqrt(dx * dx + dy * dy))
        End Get
    End Property

End Class
End Namespace
