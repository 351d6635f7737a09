Namespace DataAccess
''' <summary>
''' Nine matrix entries named by row and column. The parameterless constructor leaves all of them 0,
''' which is not the identity matrix.
''' </summary>
Friend Class AffineParameters

    ''' <summary>
    ''' Fields are Protected, so a derived class can write an entry directly without going through
    ''' its property. Each name gives row then column: _m12 is row 1, column 2, and _m31 is row 3,
    ''' column 1.
    ''' </summary>
    Protected _m11 As Double
    Protected _m12 As Double
    Protected _m13 As Double
    Protected _m21 As Double
    Protected _m22 As Double
    Protected _m23 As Double
    Protected _m31 As Double
    Protected _m32 As Double
    Protected _m33 As Double

    ''' <summary>
    ''' To use the object as a transform, set the entries afterwards. For the identity, set M11, M22
    ''' and M33 to 1 and leave the rest at 0.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Arguments are taken in row-major order. The first three fill row 1, the next three row 2 and
    ''' the last three row 3, so passing them column by column stores the transpose. No value is
    ''' checked, and NaN or infinity is stored as given.
    ''' </summary>
    Friend Sub New(ByVal m11Value As Double, ByVal m12Value As Double, ByVal m13Value As Double,
                   ByVal m21Value As Double, ByVal m22Value As Double, ByVal m23Value As Double,
                   ByVal m31Value As Double, ByVal m32Value As Double, ByVal m33Value As Double)

        _m11 = m11Value
        _m12 = m12Value
        _m13 = m13Value
        _m21 = m21Value
        _m22 = m22Value
        _m23 = m23Value
        _m31 = m31Value
        _m32 = m32Value
        _m33 = m33Value

    End Sub

    ''' <summary>
    ''' Each property reads or writes only its own field. Setting one entry never changes another,
    ''' and because this is a class, every holder of the same instance sees the new value.
    ''' </summary>
    Friend Property M11() As Double
        Get
            Return (_m11)
        End Get
        Set(ByVal value As Double)
            _m11 = value
        End Set
    End Property

    Friend Property M12() As Double
        Get
            Return (_m12)
        End Get
        Set(ByVal value As Double)
            _m12 = value
        End Set
    End Property

    Friend Property M13() As Double
        Get
            Return (_m13)
        End Get
        Set(ByVal value As Double)
            _m13 = value
        End Set
    End Property

    Friend Property M21() As Double
        Get
            Return (_m21)
        End Get
        Set(ByVal value As Double)
            _m21 = value
        End Set
    End Property

    Friend Property M22() As Double
        Get
            Return (_m22)
        End Get
        Set(ByVal value As Double)
            _m22 = value
        End Set
    End Property

    Friend Property M23() As Double
        Get
            Return (_m23)
        End Get
        Set(ByVal value As Double)
            _m23 = value
        End Set
    End Property

    Friend Property M31() As Double
        Get
            Return (_m31)
        End Get
        Set(ByVal value As Double)
            _m31 = value
        End Set
    End Property

    Friend Property M32() As Double
        Get
            Return (_m32)
        End Get
        Set(ByVal value As Double)
            _m32 = value
        End Set
    End Property

    Friend Property M33() As Double
        Get
            Return (_m33)
        End Get
        Set(ByVal value As Double)
            _m33 = value
        End Set
    End Property

End Class
End Namespace
