' Workers of MiscConstants that the entry points of AlneRix/CYVOVOOutRun.20.vb call.

Namespace DataAccess
Partial Module MiscConstants

    ''' <summary>
    ''' Builds a bidirectional network from the line shapefile into sOutFName; 0 means success.
    ''' </summary>
    Public Function CalculateNetworkCosts(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                          ByVal directionField As String, ByVal fromLevelField As String,
                                          ByVal toLevelField As String, ByVal FromToCostField As String,
                                          ByVal ToFromCostField As String) As Integer
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Builds a single-direction network from the line shapefile into sOutFName; 0 means success.
    ''' </summary>
    Public Function CalculateSingleDirectionalNetworkCosts(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                                           ByVal CostField As String, ByVal fromLevelField As String,
                                                           ByVal toLevelField As String,
                                                           ByVal directionField As String) As Integer
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
