Option Strict On

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.23.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>
    ''' Gives each point a k-means cluster id, optionally writing the cluster centres.
    ''' </summary>
    Public Function PointsKMeansClusters(ByVal ds As DatasetHandle, ByVal sOutFName As String,
                                         ByVal iNumClusters As Integer, ByVal sOutCentersLayer As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
