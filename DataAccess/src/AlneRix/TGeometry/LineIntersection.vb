Namespace AlneRix.TGeometry
    ''' <summary>
    ''' Result of intersecting the line through a-b with the line through c-d: the crossing point
    ''' (Nothing for parallel or collinear lines), where it lies on each segment, and the relation.
    ''' </summary>
    Public Structure LineIntersection
        Public ReadOnly Point As PointD?
        Public ReadOnly First As LineLocation
        Public ReadOnly Second As LineLocation
        Public ReadOnly Relation As LineRelation

        Public Sub New(ByVal pointValue As PointD?, ByVal firstValue As LineLocation, ByVal secondValue As LineLocation, ByVal relationValue As LineRelation)
            Point = pointValue
            First = firstValue
            Second = secondValue
            Relation = relationValue
        End Sub

        ''' <summary>
        ''' True when the segments themselves share the crossing point.
        ''' </summary>
        Public ReadOnly Property ExistsBetween() As Boolean
            Get
                ' Start, Between and End mark a parameter within 0..1, with tolerance at the ends,
                ' so a crossing that only the extended lines reach (Before or After on either
                ' segment) gives False.
                Return Point.HasValue AndAlso (First And (LineLocation.Start Or LineLocation.Between Or LineLocation.End)) <> 0 _
                    AndAlso (Second And (LineLocation.Start Or LineLocation.Between Or LineLocation.End)) <> 0
            End Get
        End Property

        Public Shared Function Find(ByVal a As PointD, ByVal b As PointD, ByVal c As PointD, ByVal d As PointD) As LineIntersection
            ' With epsilon 0 the tests are exact: only a denominator of exactly zero counts as
            ' parallel, and only parameters of exactly 0 or 1 count as Start or End.
            Return Find(a, b, c, d, 0)
        End Function

        Public Shared Function Find(ByVal a As PointD, ByVal b As PointD, ByVal c As PointD, ByVal d As PointD, ByVal epsilon As Double) As LineIntersection
            Dim abX As Double = b.X - a.X, abY As Double = b.Y - a.Y
            Dim cdX As Double = d.X - c.X, cdY As Double = d.Y - c.Y
            Dim acX As Double = c.X - a.X, acY As Double = c.Y - a.Y
            ' Cross product of the two directions, zero when they are parallel; epsilon is
            ' compared with this raw product, so its scale grows with both segment lengths.
            Dim denom As Double = abX * cdY - abY * cdX
            If Math.Abs(denom) <= epsilon Then
                ' Parallel lines are collinear when c lies on the line through a-b.
                If Math.Abs(acX * abY - acY * abX) <= epsilon Then
                    Return New LineIntersection(Nothing, LineLocation.None, LineLocation.None, LineRelation.Collinear)
                End If
                Return New LineIntersection(Nothing, LineLocation.None, LineLocation.None, LineRelation.Parallel)
            End If
            ' s runs along a-b and t along c-d. Example: a=(0,0), b=(2,0), c=(1,-1), d=(1,1) give
            ' denom 4, s=0.5, t=0.5, point (1,0).
            Dim s As Double = (acX * cdY - acY * cdX) / denom
            Dim t As Double = (acX * abY - acY * abX) / denom
            Dim p As New PointD(a.X + s * abX, a.Y + s * abY)
            ' Any pair of lines that are not parallel gets Divergent with a point.
            Return New LineIntersection(p, LocateParameter(s, epsilon), LocateParameter(t, epsilon), LineRelation.Divergent)
        End Function

        Private Shared Function LocateParameter(ByVal q As Double, ByVal epsilon As Double) As LineLocation
            ' The endpoint tests come first so near-endpoint values snap, e.g. q=-0.0005 with
            ' epsilon 0.001 gives Start, not Before.
            If Math.Abs(q) <= epsilon Then Return LineLocation.Start
            If Math.Abs(q - 1) <= epsilon Then Return LineLocation.End
            If q < 0 Then Return LineLocation.Before
            If q > 1 Then Return LineLocation.After
            Return LineLocation.Between
        End Function
    End Structure
End Namespace
