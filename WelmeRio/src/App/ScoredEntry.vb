Imports WelmeRio
Namespace Global.App
    ''' <summary>
    ''' Holds a label, a FeatureItem and a Double score. Each property reads and writes its backing
    ''' field directly, with no check, clamp or copy.
    ''' </summary>
    Friend Class ScoredEntry
        ''' <summary>
        ''' These fields are Protected, so a derived class can set them without going through the
        ''' setters. After the empty constructor, _label and _target are Nothing and _score is 0.
        ''' </summary>
        Protected _label As String
        Protected _target As FeatureItem
        Protected _score As Double
        ''' <summary>
        ''' Empty constructor
        ''' </summary>
        Friend Sub New()
        End Sub
        ''' <summary>
        ''' Constructor with params
        ''' </summary>
        Friend Sub New(ByVal label As String, ByVal target As FeatureItem, ByVal score As Double)
            _label = label
            _target = target
            _score = score
        End Sub
        Friend Property Label() As String
            Get
                Return _label
            End Get
            Set(ByVal value As String)
                _label = value
            End Set
        End Property
        Friend Property Target() As FeatureItem
            Get
                Return _target
            End Get
            Set(ByVal value As FeatureItem)
                _target = value
            End Set
        End Property
        Friend Property Score() As Double
            Get
                Return _score
            End Get
            Set(ByVal value As Double)
                _score = value
            End Set
        End Property

    End Class
End Namespace
