Imports WelmeRio
Namespace Global.App
    ''' <summary>
    ''' Metadane na Class_info
    ''' </summary>
    Class NumberedLabel
        ''' Private fields

        Protected _number As Integer
        ''' <summary>
        ''' With the parameterless constructor, _number stays 0 and _text stays Nothing until the
        ''' setters run.
        ''' </summary>
        Protected _text As String

        ' ''' <summary>
        ' '''  Empty constructor
        ' ''' </summary>
        Friend Sub New()
        End Sub
        ' ''' <summary>
        ' ''' Constructor with params
        ' ''' </summary>
        Friend Sub New(ByVal number As Integer, ByVal text As String)
            ' Both values are kept as given: there is no range check on the number, and no trim or
            ' Nothing check on the text.
            _number = number
            _text = text
        End Sub

        Friend Property Number() As Integer
            Get
                Return _number
            End Get
            Set(ByVal value As Integer)
                _number = value
            End Set
        End Property

        Friend Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property

    End Class
End Namespace
