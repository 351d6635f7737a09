Option Strict On

' Workers of PostGisTransfer that the entry points of AlneRix/CYVOVOOutRun.7.vb call.

Namespace DataAccess
Partial Module PostGisTransfer

    ''' <summary>
    ''' Drops the listed layers from the PostGIS database.
    ''' </summary>
    Public Function DeleteLayers(ByVal sDatabaseServer As String, ByVal sDatabaseName As String,
                                 ByVal pLayerList As List(Of String), ByVal sPort As String,
                                 ByVal sUserName As String, ByVal sPass As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Uploads the listed datasets as PostGIS tables.
    ''' </summary>
    Public Function ExportLayers(ByVal pLayerList As List(Of String), ByVal sDatabaseServer As String,
                                 ByVal sDatabaseName As String, ByVal sPort As String, ByVal sUserName As String,
                                 ByVal sPass As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Downloads the listed PostGIS layers into the workspace.
    ''' </summary>
    Public Function ImportLayers(ByVal sDatabaseServer As String, ByVal sDatabaseName As String,
                                 ByVal pLayerList As List(Of String), ByVal sOutWorkspaceName As String,
                                 ByVal sPort As String, ByVal sUserName As String, ByVal sPass As String) As Boolean
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
