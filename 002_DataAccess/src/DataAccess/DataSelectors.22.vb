Option Strict On

' Workers of DataSelectors that the entry points of AlneRix/CYVOVOOutRun.22.vb call.

Namespace DataAccess
Partial Module DataSelectors

    ''' <summary>
    ''' Writes the sinks (pour points) of the stream network.
    ''' </summary>
    Public Function vdnSDNFindSinks(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the sources of the stream network.
    ''' </summary>
    Public Function vdnSDNFindSources(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the links that form loops in the stream network.
    ''' </summary>
    Public Function vdnSDNCheckForLoops(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Traces the stream network up- or downstream from the points; the entry passes "" as sOption.
    ''' </summary>
    Public Function vdnSDNTraverseNetwork(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String,
                                          ByVal vPtLayer As DatasetHandle, ByVal tolerance As Double,
                                          ByVal direction As GalneVio.SDNAlgorithms.SDNTraceDirection,
                                          ByVal vBarrierLayer As DatasetHandle, ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the stream links with their Strahler or Shreve order.
    ''' </summary>
    Public Function vdnSDNClassifyStreams(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String,
                                          ByVal classification As AlneRix.CYVOVOOutRun.StreamClassification) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
