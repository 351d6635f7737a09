Option Strict On

' Workers of PostGisTransfer that the entry points of AlneRix/CYVOVOOutRun.8.vb call.

Namespace DataAccess
Partial Module PostGisTransfer

    ''' <summary>
    ''' Downloads one ArcGIS REST layer filtered by sWhere and pEnvelope; the entry passes "", "" and True.
    ''' </summary>
    Public Function ImportRestLayer(ByVal sURL As String, ByVal sInLayerName As String, ByVal sOutFName As String,
                                    ByVal sWhere As String, ByVal pEnvelope As Envelope, ByVal sUserName As String,
                                    ByVal sPassword As String, ByVal bOption As Boolean) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Downloads the listed ArcGIS REST layers into the workspace.
    ''' </summary>
    Public Function ImportRestLayers(ByVal sURL As String, ByVal pListOfCatalogPaths As List(Of String),
                                     ByVal sOutWorkspaceName As String, ByVal sWhere As String,
                                     ByVal pEnvelope As Envelope, ByVal sUserName As String, ByVal sPassword As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Downloads the listed WFS layers into the workspace; the entry passes "" credentials.
    ''' </summary>
    Public Function ImportWfsLayers(ByVal sURL As String, ByVal pListOfNames As List(Of String),
                                    ByVal sOutWorkspaceName As String, ByVal sUserName As String,
                                    ByVal sPassword As String) As Boolean
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
