Option Strict On

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.13.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>
    ''' Joins each point to its iNumberNeighbours nearest points within dCutOff.
    ''' </summary>
    Public Function ConnectPoints(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                  ByVal iNumberNeighbours As Integer, ByVal dCutOff As Double,
                                  ByVal bAddDuplicates As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Places points along each line every dStationDistance.
    ''' </summary>
    Public Function StationPoints(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                  ByVal dStationDistance As Double, ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
