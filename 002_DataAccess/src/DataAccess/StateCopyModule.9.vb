Option Strict On

' Workers of StateCopyModule that the entry points of AlneRix/CYVOVOOutRun.9.vb call.

Namespace DataAccess
Partial Module StateCopyModule

    ''' <summary>
    ''' Zips the shapefile's component files into sOutFName; the entry ignores the result.
    ''' </summary>
    Public Function ZipShapefile(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sFunction As String,
                                 ByVal sModule As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Creates an empty file geodatabase in the workspace.
    ''' </summary>
    Public Function CreateFileGdb(ByVal sOutWorkspaceName As String, ByVal sFileGDBName As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Copies the features matching the attribute where-clause; the entry passes False as bOption.
    ''' </summary>
    Public Function SelectFeatures(ByVal dsIn As DatasetHandle, ByVal sOutFName As String,
                                   ByVal sSQLExpression As String, ByVal sFunction As String, ByVal sModule As String,
                                   ByVal bOption As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Reprojects the dataset to the spatial reference of dsRef.
    ''' </summary>
    Public Function ProjectDataset(ByVal dsIn As DatasetHandle, ByVal dsRef As DatasetHandle,
                                   ByVal sOutFName As String, ByVal sFunction As String, ByVal sModule As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Buffers each feature by a fixed or field distance, optionally dissolving with statistics.
    ''' </summary>
    Public Function BufferFeatures(ByVal dsIn As DatasetHandle, ByVal sOutFName As String,
                                   ByVal dBufferDistance As Double, ByVal sBufferField As String,
                                   ByVal bDissolve As Boolean, ByVal sDissolveFields As String,
                                   ByVal sStatisticsFields As String, ByVal bCreateMultipart As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Translates every geometry by dDeltaX, dDeltaY.
    ''' </summary>
    Public Function MoveFeatures(ByVal dsIn As DatasetHandle, ByVal sOutFName As String, ByVal sOption As String,
                                 ByVal dDeltaX As Double, ByVal dDeltaY As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
