Option Strict On

' Workers of OdMatrixSelectors that the entry points of AlneRix/CYVOVOOutRun.22.vb call.

Namespace DataAccess
Partial Module OdMatrixSelectors

    ''' <summary>
    ''' Writes the zone of influence of each point up to the cut-off; the entry passes False as bOption.
    ''' </summary>
    Public Function vdnPartitionNetwork(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String,
                                        ByVal vPtLayer As DatasetHandle, ByVal tolerance As Double,
                                        ByVal cutoffCosts As Double, ByVal cutoffFieldName As String,
                                        ByVal vBarrierLayer As DatasetHandle, ByVal barriersDirectionField As String,
                                        ByVal overlapsAllowed As Boolean, ByVal bOption As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the network links that no point reaches.
    ''' </summary>
    Public Function vdnIdentifyUnreachableLinks(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String,
                                                ByVal vPtLayer As DatasetHandle, ByVal tolerance As Double,
                                                ByVal vBarrierLayer As DatasetHandle,
                                                ByVal barriersDirectionField As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
