Imports System.Globalization
Imports DataAccess

Namespace AlneRix.TGeometry
    ''' <summary>
    ''' Represents ordered pair of double-precision floating-point numbers
    ''' in 1D, 2D or 3D cartesian coordinate system.
    ''' </summary>
    <Serializable()>
    Public Structure PointD
        ''' <summary>
        ''' The empty <see cref="PointD"/> (all coordinates are zeros).
        ''' </summary>
        Public Shared ReadOnly Empty As PointD = New PointD()
        ''' <summary>
        ''' Value of the X coordinate.
        ''' </summary>
        Public ReadOnly X As Double
        ''' <summary>
        ''' Value of the Y coordinate.
        ''' </summary>
        Public ReadOnly Y As Double
        ''' <summary>
        ''' Value of the Z coordinate.
        ''' </summary>
        Public ReadOnly Z As Double
        ''' <summary>
        ''' Measure value. Only the five-argument constructor sets it; every other constructor and
        ''' operation leaves it 0.
        ''' </summary>
        Public ReadOnly M As Double
        ''' <summary>
        ''' Set from pValue by the five-argument constructor, and 0 everywhere else.
        ''' </summary>
        Public ReadOnly Weight As Double

        ''' <summary>
        ''' Creates a <see cref="PointD"/> object using specified coordinates.
        ''' </summary>
        ''' <param name="xValue">Value of the X coordinate.</param>
        ''' <param name="yValue">Value of the Y coordinate.</param>
        Public Sub New(ByVal xValue As Double, ByVal yValue As Double)
            ' Z, M and Weight stay at their default of 0 with this constructor.
            X = xValue
            Y = yValue
        End Sub

        ''' <summary>
        ''' Creates a <see cref="PointD"/> object using specified coordinates.
        ''' </summary>
        ''' <param name="xValue">Value of the X coordinate.</param>
        ''' <param name="yValue">Value of the Y coordinate.</param>
        ''' <param name="zValue">Value of the Z coordinate.</param>
        Public Sub New(ByVal xValue As Double, ByVal yValue As Double, ByVal zValue As Double, ByVal mValue As Double, ByVal pValue As Double)
            X = xValue
            Y = yValue
            Z = zValue
            M = mValue
            Weight = pValue
        End Sub

#Region "Properties"

        ''' <summary>
        ''' Gets the angle from the positive direction of X, coounter-clockwise, in radians.
        ''' </summary>
        Public ReadOnly Property Angle() As Double
            Get
                ' Math.Atan2 returns a value in (-PI, PI]. For (0, 0) it returns 0 instead of
                ' failing.
                Return Math.Atan2(Y, X)
            End Get
        End Property

        ''' <summary>
        ''' Gets the length of the vector.
        ''' </summary>
        Public ReadOnly Property Length() As Double
            Get
                ' Only X and Y are used, so Z has no effect on the length.
                Return Math.Sqrt(X * X + Y * Y)
            End Get
        End Property

        ''' <summary>
        ''' Gets the squared length of the vector.
        ''' </summary>
        Public ReadOnly Property LengthSquared() As Double
            Get
                ' Compare squared lengths instead of Length when only the order matters. This
                ' skips the square root.
                Return X * X + Y * Y
            End Get
        End Property

#End Region

#Region "Math"

        ''' <summary>
        ''' Adds two vectors.
        ''' </summary>
        ''' <param name="point">Vector to add.</param>
        ''' <returns>The result of addiing two vectors.</returns>
        Public Function Add(ByVal point As PointD) As PointD
            ' Only X and Y are added. The result's Z, M and Weight are 0, whatever the operands
            ' hold.
            Return New PointD(X + point.X, Y + point.Y)
        End Function

        ''' <summary>
        ''' Calculates counter-clockwise angle to another vector from this vector in radians.
        ''' </summary>
        ''' <param name="vector">Destination vector.</param>
        ''' <returns>A value in the range [-PI, PI] radians.</returns>
        Public Function AngleBetween(ByVal vector As PointD) As Double
            ' The cross product gives the sine part and the dot product the cosine part. Positive
            ' means the angle to vector is counter-clockwise. For example, (1,0) to (0,1) gives
            ' atan2(1, 0) = PI/2.
            Dim a As Double = X * vector.Y - Y * vector.X
            Dim b As Double = X * vector.X + Y * vector.Y
            Return Math.Atan2(a, b)
        End Function

        ''' <summary>
        ''' Calculates counter-clockewise angle from vector (this,a) to vector (this, b).
        ''' </summary>
        ''' <param name="a">The coordinate of the first point.</param>
        ''' <param name="b">The coordinate of the second point.</param>
        ''' <returns>A value in the range [-PI, PI] radians.</returns>
        Public Function AngleBetween(ByVal a As PointD, ByVal b As PointD) As Double
            ' Both vectors are taken relative to this point, so this point acts as the vertex of
            ' the angle.
            Dim ax As Double = a.X - X
            Dim ay As Double = a.Y - Y
            Dim bx As Double = b.X - X
            Dim by As Double = b.Y - Y
            Dim c As Double = ax * by - ay * bx
            Dim d As Double = ax * bx + ay * by
            Return Math.Atan2(c, d)
        End Function

        ''' <summary>
        ''' Calculates cross-product length of two vectors.
        ''' </summary>
        ''' <param name="vector">Vector to get cross-product length to.</param>
        ''' <returns>Cross-product length.</returns>
        Public Function CrossProductLength(ByVal vector As PointD) As Double
            ' Positive when vector lies counter-clockwise of this one, zero when they are
            ' parallel. For example, (1,0) with (0,1) gives 1.
            Return X * vector.Y - Y * vector.X
        End Function

        ''' <summary>
        ''' Calculates cross-product length from vector (this,a) to vector (this, b).
        ''' </summary>
        ''' <param name="a">The coordinate of the first point.</param>
        ''' <param name="b">The coordinate of the second point.</param>
        ''' <returns>Cross-product length.</returns>
        Public Function CrossProductLength(ByVal a As PointD, ByVal b As PointD) As Double
            ' The result is twice the signed area of the triangle (this, a, b). For this=(0,0),
            ' a=(1,0) and b=(0,1) the result is 1, a counter-clockwise turn.
            Return (a.X - X) * (b.Y - Y) - (a.Y - Y) * (b.X - X)
        End Function

        ''' <summary>
        ''' Creates <see cref="PointD"/> from polar coordinates.
        ''' </summary>
        ''' <param name="length">Vector's length.</param>
        ''' <param name="angle">Angle in radians.</param>
        Public Shared Function FromPolar(ByVal length As Double, ByVal angle As Double) As PointD
            ' Math.Cos and Math.Sin round their results. With angle PI/2 and length 2 the result
            ' is about (1.2E-16, 2), not exactly (0, 2).
            Return New PointD(length * Math.Cos(angle), length * Math.Sin(angle))
        End Function

        ''' <summary>
        ''' Determines whether this vector and two other are collinear.
        ''' </summary>
        ''' <param name="a">The coordinate of a first point.</param>
        ''' <param name="b">The coordinate of a second point.</param>
        ''' <returns>True if vectors collinear, otherwise - false.</returns>
        Public Function IsCollinear(ByVal a As PointD, ByVal b As PointD) As Boolean
            ' An exact zero test. With computed coordinates rounding rarely gives exactly 0, so
            ' the epsilon overload is the one that tolerates it.
            Return CrossProductLength(a, b) = 0
        End Function

        ''' <summary>
        ''' Determines whether this vector and two other are almost collinear.
        ''' </summary>
        ''' <param name="a">The coordinate of a first point.</param>
        ''' <param name="b">The coordinate of a second point.</param>
        ''' <param name="epsilon">Mininal acceptable difference between actual cross-product 
        ''' length and critical value.</param>
        ''' <returns>True if vectors almost collinear, otherwise - false.</returns>
        Public Function IsCollinear(ByVal a As PointD, ByVal b As PointD, ByVal epsilon As Double) As Boolean
            ' epsilon bounds the cross product, which is an area in squared coordinate units, not
            ' a distance.
            Return Math.Abs(CrossProductLength(a, b)) <= epsilon
        End Function

        ''' <summary>
        ''' Moves this point to another with a specified distance.
        ''' </summary>
        ''' <param name="target">Destination point.</param>
        ''' <param name="distance">Distance to move from this point to destination point.</param>
        ''' <returns>A new point has been moved to <paramref name="target"/> with
        ''' the given distance. This point if <paramref name="distance"/> equals to zero.</returns>
        Public Function Move(ByVal target As PointD, ByVal distance As Double) As PointD
            ' Returns this point unchanged, keeping Z, M and Weight. The other branches return a
            ' point with only X and Y.
            If distance = 0 Then Return Me

            Dim dX As Double = target.X - X
            Dim dY As Double = target.Y - Y
            ' Axis-aligned directions are handled without the square root, so the offset is
            ' exactly distance.
            If dX = 0.0 Then
                If dY > 0.0 Then
                    Return New PointD(X, Y + distance)
                ElseIf dY < 0.0 Then
                    Return New PointD(X, Y - distance)
                Else
                    ' target equals this point, so there is no direction to move in and the point
                    ' stays put.
                    Return Me
                End If
            ElseIf dY = 0.0 Then
                If dX > 0.0 Then
                    Return New PointD(X + distance, Y)
                Else
                    Return New PointD(X - distance, Y)
                End If
            End If
            ' A general direction: the unit vector from this point to target is scaled by
            ' distance. From (0,0) toward (3,4) with distance 10: denom 5, result (6,8). A
            ' negative distance moves away from target.
            Dim denom As Double = Math.Sqrt(dX * dX + dY * dY)
            Return New PointD(X + distance * dX / denom, Y + distance * dY / denom)
        End Function

        ''' <summary>
        ''' Calculates dot-product (or scalar product) of two vectors.
        ''' </summary>
        ''' <param name="vector">Second vector in dot-prodct.</param>
        ''' <returns>Dot-product length.</returns>
        Public Function Multiply(ByVal vector As PointD) As Double
            ' Z is ignored. The dot product is 0 when the vectors are perpendicular.
            Return X * vector.X + Y * vector.Y
        End Function

        ''' <summary>
        ''' Normalizes vector.
        ''' </summary>
        ''' <returns>Normalized vector.</returns>
        Public Function Normalize() As PointD
            ' The direction comes from the angle, so the zero vector has angle 0 and normalizes to
            ' (1, 0).
            Dim angle As Double = Math.Atan2(Y, X)
            Return New PointD(Math.Cos(angle), Math.Sin(angle))
        End Function

        ''' <summary>
        ''' Restricts vector into rectangle.
        ''' </summary>
        ''' <param name="minX">Minimum X linit.</param>
        ''' <param name="minY">Minimum Y limit.</param>
        ''' <param name="maxX">Maximum X limit.</param>
        ''' <param name="maxY">Maximum Y limit.</param>
        ''' <returns>Restricted vector.</returns>
        Public Function Restrict(ByVal minX As Double, ByVal minY As Double,
            ByVal maxX As Double, ByVal maxY As Double) As PointD
            ' Each axis is clamped on its own. Z, M and Weight are not carried into the result.
            Dim resultX As Double = X
            Dim resultY As Double = Y
            If resultX < minX Then
                resultX = minX
            ElseIf resultX > maxX Then
                resultX = maxX
            End If
            If resultY < minY Then
                resultY = minY
            ElseIf resultY > maxY Then
                resultY = maxY
            End If
            Return New PointD(resultX, resultY)
        End Function

        ''' <summary>
        ''' Subtracts a specified vector from this vector.
        ''' </summary>
        ''' <param name="point">The <see cref="PointD"/> to subtract from the 
        ''' structure.</param>
        ''' <returns>The <see cref="PointD"/> that is the result of the subtraction operation.</returns>
        Public Function Subtract(ByVal point As PointD) As PointD
            ' As with Add, the result has Z, M and Weight equal to 0.
            Return New PointD(X - point.X, Y - point.Y)
        End Function

#End Region

#Region "Object overrides"

        ''' <summary>
        ''' Converts the value of this object to its equivalent string representation.
        ''' </summary>
        ''' <returns>The string representation of the X and Y coordinates.</returns>
        Public Overrides Function ToString() As String
            ' Invariant culture gives the same decimal separator whatever the machine's regional
            ' settings.
            Return String.Format(CultureInfo.InvariantCulture, StringDecoder.hy(76097), X, Y)
        End Function

#End Region

#Region "Operators"

        ''' <summary>
        ''' Compares two <see cref="PointD"/> objects.  The result specifies whether 
        ''' the values of the X and Y properties of the two <see cref="PointD"/> 
        ''' objects are equal.
        ''' </summary>
        ''' <param name="a">A <see cref="PointD"/> to compare.</param>
        ''' <param name="b">A <see cref="PointD"/> to compare.</param>
        ''' <returns>True if the two <see cref="PointD"/> are equal, 
        ''' false otherwise.</returns>
        Public Shared Operator =(ByVal a As PointD, ByVal b As PointD) As Boolean
            ' Only X and Y are compared. Points that differ only in Z, M or Weight are equal.
            Return a.Equals(b)
        End Operator

        ''' <summary>
        ''' Compares two <see cref="PointD"/> objects.  The result specifies whether 
        ''' the values of the X or Y coordinates of the two <see cref="PointD"/> 
        ''' objects are unequal.
        ''' </summary>
        ''' <param name="a">A <see cref="PointD"/> to compare.</param>
        ''' <param name="b">A <see cref="PointD"/> to compare.</param>
        ''' <returns>True if values of the X and Y coordinates 
        ''' of the two <see cref="PointD"/> objects are unequal; False otherwise.</returns>
        Public Shared Operator <>(ByVal a As PointD, ByVal b As PointD) As Boolean
            Return Not a.Equals(b)
        End Operator

        ''' <summary>
        ''' Adds the X and Y coordinates of a specified <see cref="PointD"/> value
        ''' to the X and Y coordinates of this <see cref="PointD"/> value and returns
        ''' a <see cref="PointD"/> whose X and Y coordinates represent the sum.
        ''' </summary>
        ''' <param name="a">The source <see cref="PointD"/>.</param>
        ''' <param name="b">The <see cref="PointD"/> to add.</param>
        ''' <returns>The <see cref="PointD"/> that is the sum of the values
        ''' of the two <see cref="PointD"/> classes.</returns>
        Public Shared Operator +(ByVal a As PointD, ByVal b As PointD) As PointD
            Return a.Add(b)
        End Operator

        ''' <summary>
        ''' Calculates dot-product (or scalar product) of two vectors.
        ''' </summary>
        ''' <param name="a">First vector in dot-product.</param>
        ''' <param name="b">Second vector in dot-prodct.</param>
        ''' <returns>Dot-product length.</returns>
        Public Shared Operator *(ByVal a As PointD, ByVal b As PointD) As Double
            Return a.Multiply(b)
        End Operator

        ''' <summary>
        ''' Subtracts a specified vector from another.
        ''' </summary>
        ''' <param name="a">The value from which to subtract.</param>
        ''' <param name="b">The <see cref="PointD"/> to subtract.</param>
        ''' <returns>A <see cref="PointD"/> that is the result of the subtraction operation.</returns>
        Public Shared Operator -(ByVal a As PointD, ByVal b As PointD) As PointD
            Return a.Subtract(b)
        End Operator

#End Region

#Region "Equality"

        ''' <summary>
        ''' Specifies whether this <see cref="PointD"/> contains
        ''' the same values as a specified <see cref="Object"/>.
        ''' </summary>
        ''' <param name="obj">An <see cref="Object"/> to compare.</param>
        ''' <returns>True if <paramref name="obj"/> is a <see cref="PointD"/> and has 
        ''' the some values as this <see cref="PointD"/>. False otherwise.</returns>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' The type test fails for Nothing and for any other type, so both return False.
            Return If(obj Is Nothing OrElse Not (TypeOf obj Is PointD), False, Equals(CType(obj, PointD)))
        End Function

        ''' <summary>
        ''' Specifies whether this <see cref="PointD"/> contains
        ''' the same values as a specified <see cref="PointD"/>
        ''' </summary>
        ''' <param name="point">An <see cref="PointD"/> to compare.</param>
        ''' <returns>True if <paramref name="point"/> has the same X and Y values 
        ''' as this <see cref="PointD"/>. False otherwise.</returns>
        Public Overloads Function Equals(ByVal point As PointD) As Boolean
            ' Exact Double comparison, so a point whose X or Y is NaN is never equal to itself.
            Return X = point.X AndAlso Y = point.Y
        End Function

        ''' <summary>
        ''' Specifies whether this <see cref="PointD"/> contains
        ''' the same values as a specified <see cref="PointD"/>
        ''' </summary>
        ''' <param name="a">First <see cref="PointD"/> to compare.</param>
        ''' <param name="b">Second <see cref="PointD"/> to compare.</param>
        ''' <returns>True if <paramref name="a"/> has the same X and Y values 
        ''' as a <paramref name="b"/>. False otherwise.</returns>
        Public Overloads Shared Function Equals(ByVal a As PointD, ByVal b As PointD) As Boolean
            Return a.Equals(b)
        End Function

        ''' <summary>
        ''' Specifies whether this <see cref="PointD"/> contains
        ''' the same values as a specified <see cref="PointD"/>
        ''' </summary>
        ''' <param name="a">First <see cref="PointD"/> to compare.</param>
        ''' <param name="b">Second <see cref="PointD"/> to compare.</param>
        ''' <param name="epsilon">Mininal acceptable difference beetween x and y of two points
        ''' to consider them as equal.</param>
        ''' <returns>True if <paramref name="a"/> has the same X and Y values 
        ''' as a <paramref name="b"/>. False otherwise.</returns>
        Public Overloads Shared Function Equals(ByVal a As PointD, ByVal b As PointD, ByVal epsilon As Double) As Boolean
            ' A square tolerance per axis, not a distance. (0,0) and (e,e) are equal although they
            ' lie e times the square root of 2 apart.
            Return Math.Abs(a.X - b.X) <= epsilon AndAlso
                Math.Abs(a.Y - b.Y) <= epsilon
        End Function

#End Region
    End Structure

    ''' <summary>
    ''' Orders points by Y first and then X, either exactly or with a tolerance. It also finds the
    ''' nearest point in a list sorted in this order.
    ''' </summary>
    <Serializable()>
    Public Class PointDComparerY
        Implements IPointDComparer, IComparer(Of PointD)

        ''' <summary>
        ''' Fields are ReadOnly, so a PointD never changes after construction and every operation
        ''' returns a new value.
        ''' </summary>
        Private _epsilon As Double

        Public Property Epsilon() As Double Implements IPointDComparer.Epsilon
            <DebuggerStepThrough()> Get
                Return _epsilon
            End Get
            <DebuggerStepThrough()> Set(ByVal value As Double)
                ' Negative values go to the check below before the value is stored.
                If value < 0.0 Then
                    GeneralConstants.ThrowArgumentException(StringDecoder.hy(76130), StringDecoder.hy(76159), False)
                End If
                _epsilon = value
            End Set
        End Property

        ''' <summary>
        ''' Y decides first; X is consulted only when the Y comparison returns 0. This is the same
        ''' order CompareExact uses.
        ''' </summary>
        Public Function CompareEpsilon(ByVal a As PointD, ByVal b As PointD) As Integer Implements IPointDComparer.CompareEpsilon
            Dim result As Integer = NumericHelpers.CompareWithTolerance(a.Y, b.Y, _epsilon)
            If result <> 0 Then Return result
            Return NumericHelpers.CompareWithTolerance(a.X, b.X, _epsilon)
        End Function

        ''' <summary>
        ''' The same order as the instance method, with the tolerance passed in, so no comparer
        ''' instance is needed.
        ''' </summary>
        Public Shared Function CompareEpsilon(ByVal a As PointD, ByVal b As PointD, ByVal epsilon As Double) As Integer
            Dim result As Integer = NumericHelpers.CompareWithTolerance(a.Y, b.Y, epsilon)
            If result <> 0 Then Return result
            Return NumericHelpers.CompareWithTolerance(a.X, b.X, epsilon)
        End Function

        Public Shared Function CompareExact(ByVal a As PointD, ByVal b As PointD) As Integer
            ' A NaN in Y or X fails every test here, so such points compare as 0 (equal).
            If a.Y < b.Y Then
                Return -1
            ElseIf a.Y > b.Y Then
                Return +1
            ElseIf a.X < b.X Then
                Return -1
            ElseIf a.X > b.X Then
                Return +1
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Returns the index of the point nearest to q. points must already be sorted ascending by
        ''' Y in this comparer's order, because the search relies on that order to stop early.
        ''' </summary>
        Public Function FindNearest(ByVal points As IList(Of PointD), ByVal q As PointD) As Integer Implements IPointDComparer.FindNearest
            If points Is Nothing OrElse points.Count = 0 Then
                GeneralConstants.ThrowArgumentException(StringDecoder.hy(76172), StringDecoder.hy(76193), False)
            End If

            ' This holds the last index, not the count.
            Dim length As Integer = points.Count - 1
            ' With a single point, that point is the nearest.
            If length = 0 Then Return 0

            Dim minY As Double = points(0).Y
            Dim maxY As Double = points(length).Y
            ' For a list sorted by Y, the first point has the smallest Y and the last the largest.
            Debug.Assert(maxY >= minY)

            Dim bestIndex As Integer
            ' A q outside the Y span of the list starts the search at the matching end.
            If q.Y <= minY Then
                bestIndex = 0
            ElseIf q.Y >= maxY Then
                bestIndex = length
            Else
                Debug.Assert(minY < maxY)
                ' The start index is guessed from where q.Y falls between minY and maxY. For 5
                ' points with Y from 0 to 8 and q.Y=4, Fix(5*4/8) = Fix(2.5) = 2.
                bestIndex = CInt(Fix(CDbl(points.Count) * (q.Y - minY) / (maxY - minY)))
                Debug.Assert(bestIndex >= 0 AndAlso bestIndex < points.Count)
            End If

            Dim vector As PointD = points(bestIndex) - q
            Dim minDistqp As Double = vector.LengthSquared
            ' An exact hit cannot be beaten.
            If minDistqp = 0 Then Return bestIndex

            Dim bestIndexqp As Integer = bestIndex
            ' The Y cut-off is widened by twice the tolerance, so points that sort out of strict Y
            ' order within epsilon are not skipped.
            Dim doubleEpsilon As Double = 2 * _epsilon

            ' Each flag turns False for good once its direction runs off the list or passes the
            ' cut-off.
            Dim upTopincreased As Boolean = True
            Dim upTopdecreased As Boolean = True
            Dim c As Integer = 1

            ' Both directions move out one step per round from the start index, so points near the
            ' guess are checked first.
            While upTopincreased OrElse upTopdecreased
                If upTopincreased Then ' Exploration: up
                    ' Next index
                    Dim nextIndex As Integer = bestIndex + c
                    If nextIndex >= points.Count Then
                        upTopincreased = False
                    Else
                        ' Range check
                        vector = points(nextIndex) - q
                        Dim ady As Double = Math.Abs(vector.Y) - doubleEpsilon
                        ' Points further on in sorted order are at least this far from q in Y.
                        ' Once the Y gap alone exceeds the best squared distance found, nothing
                        ' beyond can be nearer.
                        If ady * ady - doubleEpsilon > minDistqp Then
                            upTopincreased = False
                        Else
                            Dim distqp As Double = vector.LengthSquared
                            ' Point nearest to q found
                            If minDistqp > distqp Then
                                If distqp = 0 Then Return nextIndex
                                minDistqp = distqp
                                bestIndexqp = nextIndex
                            End If
                        End If
                    End If
                End If

                If upTopdecreased Then ' Exploration: down
                    ' Next index
                    Dim nextIndex As Integer = bestIndex - c
                    If nextIndex < 0 Then
                        upTopdecreased = False
                    Else
                        ' Range check
                        vector = points(nextIndex) - q
                        Dim ady As Double = Math.Abs(vector.Y) - doubleEpsilon
                        ' The same Y cut-off as the upward search, applied downward.
                        If ady * ady - doubleEpsilon > minDistqp Then
                            upTopdecreased = False
                        Else
                            Dim distqp As Double = vector.LengthSquared
                            ' Point nearest to q found
                            If minDistqp > distqp Then
                                If distqp = 0 Then Return nextIndex
                                minDistqp = distqp
                                bestIndexqp = nextIndex
                            End If
                        End If
                    End If
                End If

                c += 1
            End While

            ' The best index over both directions. The start index is kept if no other point was
            ' nearer.
            Return bestIndexqp
        End Function

        ''' <summary>
        ''' Nothing sorts before any point, and two Nothing values are equal.
        ''' </summary>
        Public Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements System.Collections.IComparer.Compare
            If a Is Nothing Then
                If b Is Nothing Then
                    Return 0
                Else
                    If Not (TypeOf b Is PointD) Then
                        GeneralConstants.ThrowArgumentException(StringDecoder.hy(76208), StringDecoder.hy(76159), False)
                    End If
                    Return -1
                End If
            Else
                If Not (TypeOf a Is PointD) Then
                    GeneralConstants.ThrowArgumentException(StringDecoder.hy(76208), StringDecoder.hy(76159), False)
                End If
                If b Is Nothing Then
                    Return 1
                Else
                    If Not (TypeOf b Is PointD) Then
                        GeneralConstants.ThrowArgumentException(StringDecoder.hy(76208), StringDecoder.hy(76159), False)
                    End If
                    ' Both arguments have passed the PointD type test before being unboxed here.
                    Return Compare(CType(a, PointD), CType(b, PointD))
                End If
            End If
        End Function

        Public Function Compare(ByVal a As PointD, ByVal b As PointD) As Integer
            ' With a tolerance of 0 the exact comparison is used, so no tolerance logic runs.
            If _epsilon = 0 Then
                Return CompareExact(a, b)
            Else
                Return CompareEpsilon(a, b, _epsilon)
            End If
        End Function

        ''' <summary>
        ''' The generic IComparer entry point. It forwards to Compare so that both interfaces sort
        ''' the same way.
        ''' </summary>
        Public Function Compare1(ByVal x As PointD, ByVal y As PointD) As Integer Implements IComparer(Of PointD).Compare
            Return Compare(x, y)
        End Function
    End Class
End Namespace
