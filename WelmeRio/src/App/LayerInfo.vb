Imports WelmeRio
Namespace Global.App
    Class LayerInfo
        ''Private fields

        Protected _title As String
        ''' <summary>
        ''' The path is stored exactly as given, with no trim or check. The parameterless
        ''' constructor leaves it Nothing, and likewise _title and _description, until a setter or
        ''' the three-argument constructor fills them.
        ''' </summary>
        Protected _path As String
        Protected _description As String
        ''' <summary>
        ''' Empty constructor
        ''' </summary>
        Friend Sub New()

        End Sub
        ''' <summary>
        ''' Constructor with params
        ''' </summary>
        Friend Sub New(ByVal title As String, ByVal path As String, ByVal description As String)
            ' The arguments are stored in the order title, path, description with no check, so
            ' Nothing or empty strings pass through unchanged.
            _title = title
            _path = path
            _description = description
        End Sub


        Friend Property Title() As String
            Get
                Return _title
            End Get
            Set(ByVal value As String)
                _title = value
            End Set
        End Property
        Friend Property Path() As String
            Get
                Return _path
            End Get
            Set(ByVal value As String)
                ' Any string, including Nothing, replaces the stored path without validation.
                _path = value
            End Set
        End Property
        Friend Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property

    End Class
End Namespace
