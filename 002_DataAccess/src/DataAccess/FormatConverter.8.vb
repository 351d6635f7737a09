Option Strict On

' Workers of FormatConverter that the entry points of AlneRix/CYVOVOOutRun.8.vb call.

Namespace DataAccess
Partial Module FormatConverter

    ''' <summary>
    ''' Writes the dataset as GML.
    ''' </summary>
    Public Function ToGml(ByVal pInDS As DatasetHandle, ByVal sOutFName As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Converts between the dataset and OSM for the geometry type ("All" by default at the entry).
    ''' </summary>
    Public Function ToOsm(ByVal pInDS As DatasetHandle, ByVal sOutFName As String, ByVal sGeometryType As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the dataset as GeoJSON.
    ''' </summary>
    Public Function ToGeoJson(ByVal pInDS As DatasetHandle, ByVal sOutFName As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the features of the geometry type from a GeoJSON dataset to sOutFName.
    ''' </summary>
    Public Function FromGeoJson(ByVal pInDS As DatasetHandle, ByVal sOutFName As String, ByVal sGeometryType As String) As Boolean
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
