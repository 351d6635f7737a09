Option Strict On

' Workers of OdMatrixSelectors that the entry points of AlneRix/CYVOVOOutRun.21.vb call.

Namespace DataAccess
Partial Module OdMatrixSelectors

    ''' <summary>
    ''' Routes through the points in sort order over the network; barriersDataset may be Nothing.
    ''' </summary>
    Public Function generateShortestPath(ByVal theNetwork As GalneVio.Network, ByVal sOutFName As String,
                                         ByVal pointsDataset As DatasetHandle, ByVal tolerance As Double,
                                         ByVal barriersDataset As DatasetHandle,
                                         ByVal barriersDirectionField As String, ByVal sortField As String,
                                         ByVal sortDirection As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Orders the visits of the destinations from the origin over the network.
    ''' </summary>
    Public Function generateTravelingSalesman(ByVal theNetwork As GalneVio.Network,
                                              ByVal originsDataset As DatasetHandle,
                                              ByVal destinationsDataset As DatasetHandle, ByVal sOutFName As String,
                                              ByVal tolerance As Double, ByVal barriersDataset As DatasetHandle,
                                              ByVal barriersDirectionField As String, ByVal bStraightLine As Boolean,
                                              ByVal bReturnToOrigin As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the origin-destination cost matrix over the network up to dCutOff.
    ''' </summary>
    Public Function generateODMatrix(ByVal theNetwork As GalneVio.Network, ByVal originsDataset As DatasetHandle,
                                     ByVal destinationsDataset As DatasetHandle, ByVal sOutFName As String,
                                     ByVal tolerance As Double, ByVal barriersDataset As DatasetHandle,
                                     ByVal barriersDirectionField As String, ByVal bStraightLine As Boolean,
                                     ByVal dCutOff As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Finds the closest facilities for each origin over the network.
    ''' </summary>
    Public Function generateLocationAllocation(ByVal theNetwork As GalneVio.Network,
                                               ByVal originsDataset As DatasetHandle,
                                               ByVal destinationsDataset As DatasetHandle, ByVal sOutFName As String,
                                               ByVal tolerance As Double, ByVal facilities As Integer,
                                               ByVal travelToCustomer As Boolean,
                                               ByVal barriersDataset As DatasetHandle,
                                               ByVal barriersDirectionField As String, ByVal bStraightLine As Boolean,
                                               ByVal dCutOff As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
