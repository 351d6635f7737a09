Imports WelmeRio
Namespace Global.App
    ''' <summary>
    ''' Holds a name, a Short code and a Double amount, with no checks on any of them; the fields
    ''' are Protected, so subclasses can set them without the properties.
    ''' </summary>
    Friend Class CodedValue
        Protected _name As String
        Protected _code As Short
        Protected _amount As Double

        ''' <summary>
        ''' Empty constructor
        ''' </summary>
        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Constructor with params
        ''' </summary>
        Friend Sub New(ByVal sName As String, ByVal code As Short, ByVal amount As Double)
            ' The code must fit in a Short (-32768 to 32767); with the empty constructor the name
            ' stays Nothing and code and amount stay 0.
            _name = sName
            _code = code
            _amount = amount
        End Sub
        Friend Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property
        Friend Property Code() As Short
            Get
                Return _code
            End Get
            Set(ByVal value As Short)
                _code = value
            End Set
        End Property
        Friend Property Amount() As Double
            Get
                Return _amount
            End Get
            Set(ByVal value As Double)
                _amount = value
            End Set
        End Property

    End Class
End Namespace
