Namespace AlneRix.TGeometry

	''' <summary>
	''' Immutable value type: Start and End are ReadOnly, so Reverse and the constructors always
	''' build a new line.
	''' </summary>
	<Serializable()> _
	Public Structure LineD
		''' <summary>
		''' Equal to New LineD(), with both endpoints at their default values.
		''' </summary>
		Public Shared ReadOnly Empty As New LineD()
		Public ReadOnly Start As PointD
		Public ReadOnly [End] As PointD

		Public Sub New(ByVal startX As Double, ByVal startY As Double, ByVal endX As Double, ByVal endY As Double)
			Me.New(New PointD(startX, startY), New PointD(endX, endY))
		End Sub
		Public Sub New(ByVal startPoint As PointD, ByVal endPoint As PointD)
			Me.Start = startPoint
			Me.End = endPoint
		End Sub

		''' <summary>
		''' Gets the angle (in radians) between the start and end of this line and the x-axis. The angle will be between -PI and PI.
		''' </summary>
		Public ReadOnly Property Angle() As Double
			Get
				Dim deltaX As Double = [End].X - Start.X
				Dim deltaY As Double = [End].Y - Start.Y

				' Atan2 keeps the quadrant: (0,0)-(0,1) gives PI/2 and (0,0)-(-1,0) gives PI. A
				' zero-length line gives 0.
				Return Math.Atan2(deltaY, deltaX)
			End Get
		End Property
		''' <summary>
		''' Gets the inverse, or slope, of this line. If the line is vertical, a Double.MaxValue is returned.
		''' </summary>
		Public ReadOnly Property InverseSlope() As Double
			Get
				Dim dY As Double = [End].Y - Start.Y

				' The sentinel is returned when dY is zero, which is a horizontal line.
				' Zero-length lines also take this path, so callers must test for Double.MaxValue.
				If dY = 0 Then
					Return Double.MaxValue
				End If

				Return ([End].X - Start.X) / dY
			End Get
		End Property
		''' <summary>
		''' Gets the length of this line.
		''' </summary>
		Public ReadOnly Property Length() As Double
			Get
				Dim dx As Double = [End].X - Start.X
				Dim dy As Double = [End].Y - Start.Y

				Return Math.Sqrt(dx * dx + dy * dy)
			End Get
		End Property
		''' <summary>
		''' Gets the squared length of this line.
		''' </summary>
		Public ReadOnly Property LengthSquared() As Double
			Get
				Dim dx As Double = [End].X - Start.X
				Dim dy As Double = [End].Y - Start.Y

				' Avoids the square root, so lines can be compared by length cheaply.
				Return dx * dx + dy * dy
			End Get
		End Property
		''' <summary>
		''' Gets the slope, or change in y over change in x, of this line. If the line is vertical, a Double.MaxValue is returned. 
		''' </summary>
		Public ReadOnly Property Slope() As Double
			Get
				Dim dX As Double = [End].X - Start.X

				' Vertical and zero-length lines both return Double.MaxValue rather than infinity.
				If dX = 0 Then
					Return Double.MaxValue
				End If

				Return (Me.End.Y - Start.Y) / dX
			End Get
		End Property
		Public ReadOnly Property Vector() As PointD
			Get
				Return New PointD(Me.End.X - Start.X, Me.End.Y - Start.Y)
			End Get
		End Property

		Public Function DistanceSquared(ByVal q As PointD) As Double
			' Exact endpoint matches skip the projection and return 0 with no rounding.
			If q = Start OrElse q = [End] Then
				Return 0
			End If

			Dim lx As Double = Start.X
			Dim ly As Double = Start.Y
			Dim x As Double = [End].X - lx
			Dim y As Double = [End].Y - ly

			' A zero-length line skips the projection, and the distance is measured to Start.
			If x <> 0 OrElse y <> 0 Then
				' Find the projection of q on L
				Dim u As Double = ((q.X - lx) * x + (q.Y - ly) * y) / (x * x + y * y)

				' u is clamped to the segment. For (0,0)-(4,0) and q=(2,3), u=0.5 and the result
				' is 9. For q=(6,1), u=1.5, so End is used and the result is 5. A u of 0 or less
				' keeps Start.
				If u > 1.0 Then
					lx = [End].X
					ly = [End].Y
				ElseIf u > 0.0 Then
					lx += u * x
					ly += u * y
				End If
			End If

			lx = q.X - lx
			ly = q.Y - ly

			Return lx * lx + ly * ly
		End Function
		''' <summary>
		''' Finds the x-value for the point on the line with the specified y-value.
		''' </summary>
		''' <param name="y">
		''' The y-value of the point on line to return the x-value of.
		''' </param>
		''' <returns>
		''' If line is horizontal, Double.MaxValue is returned.
		''' Otherwise, the x-value of the point at the specified y-value on this line is returned.
		''' </returns>
		Public Function FindX(ByVal y As Double) As Double
			Dim dY As Double = Me.End.Y - Start.Y

			If dY = 0 Then
				Return Double.MaxValue
			End If

			' Exact endpoint hits return the stored coordinate, so no rounding from the division
			' is added.
			If y = Start.Y Then
				Return Start.X
			ElseIf y = Me.End.Y Then
				Return Me.End.X
			End If

			Return Start.X + ((y - Start.Y) * (Me.End.X - Start.X) / dY)
		End Function
		''' <summary>
		''' Finds the y-value for the point on the line with the specified x-value.
		''' </summary>
		''' <param name="x">
		''' The x-value of the point on line to return the y-value of.
		''' </param>
		''' <returns>
		''' If line is vertical, Double.MaxValue is returned. 
		''' Otherwise, the y-value of the point at the specified x-value on this line is returned.
		''' </returns>
		Public Function FindY(ByVal x As Double) As Double
			Dim dX As Double = [End].X - Start.X

			If dX = 0 Then
				Return Double.MaxValue
			End If

			' Exact endpoint hits return the stored coordinate, so no rounding from the division
			' is added.
			If x = Start.X Then
				Return Start.Y
			ElseIf x = [End].X Then
				Return [End].Y
			End If

			Return Start.Y + ((x - Start.X) * ([End].Y - Start.Y) / dX)
		End Function

		Public Function Intersect(ByVal line As LineD) As LineIntersection
			Return LineIntersection.Find(Start, [End], line.Start, line.[End])
		End Function
		Public Function Intersect(ByVal line As LineD, ByVal epsilon As Double) As LineIntersection
			Return LineIntersection.Find(Start, [End], line.Start, line.[End], epsilon)
		End Function
		''' <summary>
		''' Intersects the given point with this line.
		''' </summary>
		''' <param name="q">
		''' The point to intersect with this line.
		''' </param>
		''' <returns>
		''' The point on this line closest to q.
		''' </returns>
		Public Function Intersect(ByVal q As PointD) As PointD
			If q = Start Then
				Return Start
			End If

			If q = [End] Then
				Return [End]
			End If

			Dim lx As Double = Start.X
			Dim ly As Double = Start.Y
			Dim x As Double = [End].X - lx
			Dim y As Double = [End].Y - ly

			' A zero-length line would divide by zero below, so Start is returned instead.
			If x = 0 AndAlso y = 0 Then
				Return Start
			End If

			' Projection of q on L
			Dim u As Double = ((q.X - lx) * x + (q.Y - ly) * y) / (x * x + y * y)

			Return New PointD(lx + u * x, ly + u * y)
		End Function
		''' <summary>
		''' Locates the specified point in relation to this line.
		''' </summary>
		''' <param name="q">
		''' The location of q in relation to this line.
		''' </param>
		''' <returns>
		''' If q is at the start of this line, LineLocation.Start is returned.
		''' If q is at the end of this line, LineLocation.End is returned.
		'''	If q is collinear with this line and is after the end of this line, LineLocation.After is returned.
		'''	If q is collinear with this line and is before the start of this line, LineLocation.Before is returned.
		'''	If q is collinear with this line and is between the start and end of this line, LineLocation.Between is returned.
		''' If q is left of this line, LineLocation.Left is returned.
		''' If q is right of this line, LineLocation.Right is returned.
		''' </returns>
		Public Function Locate(ByVal q As PointD) As LineLocation
			Dim startX As Double = q.X - Start.X
			Dim startY As Double = q.Y - Start.Y

			If startX = 0 AndAlso startY = 0 Then
				Return LineLocation.Start
			End If

			Dim endX As Double = q.X - [End].X
			Dim endY As Double = q.Y - [End].Y

			If endX = 0 AndAlso endY = 0 Then
				Return LineLocation.[End]
			End If

			Dim lineX As Double = [End].X - Start.X
			Dim lineY As Double = [End].Y - Start.Y

			' Determine if q is collinear, left of, or right of line
			Dim c As Double = lineX * startY - startX * lineY

			If c > 0 Then
				Return LineLocation.Left
			ElseIf c < 0 Then
				Return LineLocation.Right
			End If

			' Being collinear, q is Between when each coordinate lies inside the endpoints' range,
			' ends included.
			If startX * endX <= 0 AndAlso startY * endY <= 0 Then
				Return LineLocation.Between
			End If

			' q opposite the line direction from Start is Before. For (0,0)-(2,0), q=(-1,0) gives
			' lineX*startX=-2, so Before. q=(3,0) gives After.
			If lineX * startX < 0 OrElse lineY * startY < 0 Then
				Return LineLocation.Before
			End If

			Return LineLocation.After
		End Function
		''' <summary>
		''' Locates the specified point in relation to this line.
		''' </summary>
		''' <param name="q">
		''' The location of q in relation to this line.
		''' </param>
		''' <param name="epsilon">The tollerance for the comparisons in the calls.</param>
		''' <returns>
		''' If q is at the start of this line, LineLocation.Start is returned.
		''' If q is at the end of this line, LineLocation.End is returned.
		'''	If q is collinear with this line and is after the end of this line, LineLocation.After is returned.
		'''	If q is collinear with this line and is before the start of this line, LineLocation.Before is returned.
		'''	If q is collinear with this line and is between the start and end of this line, LineLocation.Between is returned.
		''' If q is left of this line, LineLocation.Left is returned.
		''' If q is right of this line, LineLocation.Right is returned.
		''' </returns>
		Public Function Locate(ByVal q As PointD, ByVal epsilon As Double) As LineLocation
			Dim startX As Double = q.X - Start.X
			Dim startY As Double = q.Y - Start.Y

			If Math.Abs(startX) <= epsilon AndAlso Math.Abs(startY) <= epsilon Then
				Return LineLocation.Start
			End If

			Dim endX As Double = q.X - [End].X
			Dim endY As Double = q.Y - [End].Y

			If Math.Abs(endX) <= epsilon AndAlso Math.Abs(endY) <= epsilon Then
				Return LineLocation.[End]
			End If

			Dim lineX As Double = [End].X - Start.X
			Dim lineY As Double = [End].Y - Start.Y

			' Determine if q is collinear, left of, or right of line
			Dim c As Double = lineX * startY - startX * lineY
			' c grows with line length, so the band is scaled by |lineX|+|lineY|, which is at
			' least the length. For (0,0)-(10,0) with epsilon 0.01, the band is 0.1, and
			' q=(5,0.005) with c=0.05 counts as collinear.
			Dim sum As Double = epsilon * (Math.Abs(lineX) + Math.Abs(lineY))

			If c > sum Then
				Return LineLocation.Left
			ElseIf c < -sum Then
				Return LineLocation.Right
			End If

			' Coordinates within epsilon of an endpoint count as inside the range, so
			' near-endpoint points are not pushed to Before or After.
			If (startX * endX <= 0 OrElse Math.Abs(startX) <= epsilon OrElse Math.Abs(endX) <= epsilon) Then
				If startY * endY <= 0 OrElse Math.Abs(startY) <= epsilon OrElse Math.Abs(endY) <= epsilon Then

					Return LineLocation.Between
				End If
			End If

			If lineX * startX < 0 OrElse lineY * startY < 0 Then
				Return LineLocation.Before
			End If

			Return LineLocation.After
		End Function
		''' <summary>
		''' Locates the specified point in relation to what this line IS on.
		''' </summary>
		''' <param name="q">
		''' The location of q in relation to what this line IS on.
		''' </param>
		''' <returns>
		''' If q is at the start of this line, LineLocation.Start is returned.
		''' If q is at the end of this line, LineLocation.End is returned.
		'''	If q is collinear with this line and is after the end of this line, LineLocation.After is returned.
		'''	If q is collinear with this line and is before the start of this line, LineLocation.Before is returned.
		'''	If q is collinear with this line and is between the start and end of this line, LineLocation.Between is returned.
		''' </returns>
		Public Function LocateCollinear(ByVal q As PointD) As LineLocation
			Dim startX As Double = q.X - Start.X
			Dim startY As Double = q.Y - Start.Y

			If startX = 0 AndAlso startY = 0 Then
				Return LineLocation.Start
			End If

			Dim endX As Double = q.X - [End].X
			Dim endY As Double = q.Y - [End].Y

			If endX = 0 AndAlso endY = 0 Then
				Return LineLocation.[End]
			End If

			If (startX * endX <= 0) AndAlso (startY * endY <= 0) Then
				Return LineLocation.Between
			End If

			Dim lineX As Double = [End].X - Start.X
			Dim lineY As Double = [End].Y - Start.Y

			If lineX * startX < 0 OrElse lineY * startY < 0 Then
				Return LineLocation.Before
			End If

			Return LineLocation.After
		End Function
		''' <summary>
		''' Locates the specified point in relation to what this line IS on.
		''' </summary>
		''' <param name="q">
		''' The location of q in relation to what this line IS on.
		''' </param>
		''' <returns>
		''' If q is at the start of this line, LineLocation.Start is returned.
		''' If q is at the end of this line, LineLocation.End is returned.
		'''	If q is collinear with this line and is after the end of this line, LineLocation.After is returned.
		'''	If q is collinear with this line and is before the start of this line, LineLocation.Before is returned.
		'''	If q is collinear with this line and is between the start and end of this line, LineLocation.Between is returned.
		''' </returns>
		Public Function LocateCollinear(ByVal q As PointD, ByVal epsilon As Double) As LineLocation
			Dim startX As Double = q.X - Start.X
			Dim startY As Double = q.Y - Start.Y

			If Math.Abs(startX) <= epsilon AndAlso Math.Abs(startY) <= epsilon Then
				Return LineLocation.Start
			End If

			Dim endX As Double = q.X - [End].X
			Dim endY As Double = q.Y - [End].Y

			If Math.Abs(endX) <= epsilon AndAlso Math.Abs(endY) <= epsilon Then
				Return LineLocation.[End]
			End If

			' Same box test as the exact overload, with each coordinate also accepted when it is
			' within epsilon of either endpoint.
			If (startX * endX <= 0 OrElse (Math.Abs(startX) <= epsilon OrElse Math.Abs(endX) <= epsilon)) AndAlso (startY * endY <= 0 OrElse Math.Abs(startY) <= epsilon OrElse Math.Abs(endY) <= epsilon) Then
				Return LineLocation.Between
			End If

			Dim lineX As Double = [End].X - Start.X
			Dim lineY As Double = [End].Y - Start.Y

			If lineX * startX < 0 OrElse lineY * startY < 0 Then
				Return LineLocation.Before
			End If

			Return LineLocation.After
		End Function

		Public Function Reverse() As LineD
			' Reverse keeps the length but flips the Angle by PI. The result is not equal to this
			' line, since Equals is direction-sensitive.
			Return New LineD([End], Start)
		End Function
		Public Overloads Overrides Function ToString() As String
			' Invariant culture keeps '.' as the decimal separator, whatever the machine's locale.
			Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "[{0},{1} - {2},{3}]", Start.X, Start.Y, [End].X, [End].Y)
		End Function
		Public Shared Overloads Operator =(ByVal a As LineD, ByVal b As LineD) As Boolean
			Return a.Equals(b)
		End Operator
		Public Shared Overloads Operator <>(ByVal a As LineD, ByVal b As LineD) As Boolean
			Return Not a.Equals(b)
		End Operator
		Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
			If obj Is Nothing OrElse Not (TypeOf obj Is LineD) Then
				Return False
			End If

			Return Equals(DirectCast(obj, LineD))
		End Function

		Public Overloads Function Equals(ByVal line As LineD) As Boolean
			' Endpoints are compared in order, so (a,b) and (b,a) are not equal.
			Return Start = line.Start AndAlso [End] = line.[End]
		End Function
		Public Overloads Shared Function Equals(ByVal a As LineD, ByVal b As LineD) As Boolean
			Return a.Equals(b)
		End Function
		''' <summary>
		''' Each endpoint is compared within epsilon, and direction still matters.
		''' </summary>
		Public Shared Overloads Function Equals(ByVal a As LineD, ByVal b As LineD, ByVal epsilon As Double) As Boolean
			Return PointD.Equals(a.Start, b.Start, epsilon) AndAlso PointD.Equals(a.[End], b.[End], epsilon)
		End Function
	End Structure

End Namespace

Namespace DataAccess

	Friend Module Constants
		Public LargeLimit As Long = 1000000000
	End Module

End Namespace
