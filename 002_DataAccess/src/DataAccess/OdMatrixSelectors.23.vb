Option Strict On

' Workers of OdMatrixSelectors that the entry points of AlneRix/CYVOVOOutRun.23.vb call.

Namespace DataAccess
Partial Module OdMatrixSelectors

    ''' <summary>
    ''' Writes the service area of each point up to the cut-off, optionally with the unreached areas.
    ''' </summary>
    Public Function ServiceAreaCenters(ByVal dsNet As GalneVio.Network, ByVal sOutFName As String,
                                       ByVal pointsLayer As DatasetHandle, ByVal tolerance As Double,
                                       ByVal cutoffCosts As Double, ByVal cutoffFieldName As String,
                                       ByVal bariersLayer As DatasetHandle, ByVal barriersDirectionField As String,
                                       ByVal bAddUnreachedAreas As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
