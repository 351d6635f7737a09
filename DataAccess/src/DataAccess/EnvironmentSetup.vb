Namespace DataAccess
''' <summary>
''' Prepares GDAL/OGR for the engine. Every entry point calls it after its gate, and the opener
''' calls it before reading any input.
''' </summary>
Friend Module EnvironmentSetup

    Private _registered As Boolean = False

    ''' <summary>
    ''' Registers the OGR drivers once per process. Returns True.
    ''' </summary>
    Friend Function InitializeEnvironment() As Boolean
        If Not _registered Then
            OSGeo.OGR.Ogr.RegisterAll()
            _registered = True
        End If
        Return True
    End Function

End Module
End Namespace
