Namespace DataAccess
''' <summary>
''' Geographic position with a Short zone value.
''' </summary>
Friend Class GeoPoint

#Region "Private Variables and Constants"
    ''' <summary>
    ''' Holds one geographic position, a latitude and longitude pair, with a Short zone value; the
    ''' constructor fills all three, and each property then reads or replaces one value on its own.
    ''' </summary>
    Protected _latitude As Double
    Protected _longitude As Double
    Protected _zone As Short

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The setter checks no range, so any Double, including values outside normal latitude bounds,
    ''' is kept as given.
    ''' </summary>
    Public Property Latitude() As Double
        Get
            Return _latitude
        End Get
        Set(ByVal Value As Double)
            _latitude = Value
        End Set
    End Property

    Public Property Longitude() As Double
        Get
            Return _longitude
        End Get
        Set(ByVal Value As Double)
            _longitude = Value
        End Set
    End Property

    Public Property Zone() As Short
        Get
            Return _zone
        End Get
        Set(ByVal Value As Short)
            _zone = Value
        End Set
    End Property
#End Region

#Region "Constructors"

    ''' <summary>
    ''' i_x is stored as Latitude, i_y as Longitude and i_autoSplitCode as Zone, so the argument
    ''' order decides which field each value lands in.
    ''' </summary>
    Public Sub New(ByVal i_x As Double, ByVal i_y As Double, ByVal i_autoSplitCode As Short)

        'Initialise
        _latitude = i_x
        _longitude = i_y
        _zone = i_autoSplitCode

    End Sub


#End Region


End Class
End Namespace
