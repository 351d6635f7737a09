Option Strict On

' Workers of FormatConverter that the entry points of AlneRix/CYVOVOOutRun.7.vb call.

Namespace DataAccess
Partial Module FormatConverter

    ''' <summary>
    ''' Writes the listed datasets as layers of one GeoPackage.
    ''' </summary>
    Public Function ExportToGeoPackage(ByVal pDatasetNames As List(Of String), ByVal sOutFileName As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Opens a GeoPackage (or other OGR source) for reading; Nothing when it does not open.
    ''' </summary>
    Public Function OpenDataSource(ByVal sInFileName As String) As OSGeo.OGR.DataSource
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Copies the listed layers (all when pLayerList is Nothing) into the workspace.
    ''' </summary>
    Public Function ImportLayers(ByVal pinDataSource As OSGeo.OGR.DataSource, ByVal sOutWorkspaceName As String,
                                 ByVal pLayerList As List(Of String)) As Boolean
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
