Imports WelmeRio
Namespace Global.App
    ''' <summary>
    ''' Holds a 3x3 grid of doubles, one named field per cell, and does no arithmetic of its own.
    ''' </summary>
    Class Matrix3x3
        ''' <summary>
        ''' Protected, so subclasses can read and write the cells directly without going through the
        ''' properties.
        ''' </summary>
        Protected _element11 As Double
        Protected _element12 As Double
        Protected _element13 As Double
        Protected _element21 As Double
        Protected _element22 As Double
        Protected _element23 As Double
        Protected _element31 As Double
        Protected _element32 As Double
        Protected _element33 As Double


        ''' <summary>
        ''' Leaves all nine elements at 0.0, the Double default, so a matrix built this way is the
        ''' zero matrix and not the identity.
        ''' </summary>
        Friend Sub New()
        End Sub
        ''' <summary>
        ''' The arguments run row by row: m11, m12, m13 fill the first row and m31, m32, m33 the
        ''' last, so row-major callers keep their order and column-major callers must transpose.
        ''' </summary>
        Friend Sub New(ByVal m11 As Double, ByVal m12 As Double, ByVal m13 As Double, ByVal m21 As Double, ByVal m22 As Double, ByVal m23 As Double, ByVal m31 As Double, ByVal m32 As Double, ByVal m33 As Double)
            _element11 = m11
            _element12 = m12
            _element13 = m13

            _element21 = m21
            _element22 = m22
            _element23 = m23

            _element31 = m31
            _element32 = m32
            _element33 = m33
        End Sub
        ''' <summary>
        ''' Each of the nine properties is a plain pass-through to its field with no validation, so
        ''' NaN, infinities and negative zero are stored as given.
        ''' </summary>
        Friend Property Element11() As Double
            Get
                Return _element11
            End Get
            Set(ByVal value As Double)
                _element11 = value
            End Set
        End Property
        Friend Property Element12() As Double
            Get
                Return _element12
            End Get
            Set(ByVal value As Double)
                _element12 = value
            End Set
        End Property
        Friend Property Element13() As Double
            Get
                Return _element13
            End Get
            Set(ByVal value As Double)
                _element13 = value
            End Set
        End Property
        Friend Property Element21() As Double
            Get
                Return _element21
            End Get
            Set(ByVal value As Double)
                _element21 = value
            End Set
        End Property
        Friend Property Element22() As Double
            Get
                Return _element22
            End Get
            Set(ByVal value As Double)
                _element22 = value
            End Set
        End Property

        Friend Property Element23() As Double
            Get
                Return _element23
            End Get
            Set(ByVal value As Double)
                _element23 = value
            End Set
        End Property
        Friend Property Element31() As Double
            Get
                Return _element31
            End Get
            Set(ByVal value As Double)
                _element31 = value
            End Set
        End Property

        Friend Property Element32() As Double
            Get
                Return _element32
            End Get
            Set(ByVal value As Double)
                _element32 = value
            End Set
        End Property

        Friend Property Element33() As Double
            Get
                Return _element33
            End Get
            Set(ByVal value As Double)
                _element33 = value
            End Set
        End Property
    End Class
End Namespace
