Option Strict On

' Workers of AttributeTransferTool that the entry points of AlneRix/CYVOVOOutRun.5.vb call.

Namespace DataAccess
Partial Module AttributeTransferTool

    ''' <summary>
    ''' Joins the attributes of join features within dCutOff to each target; bKeepAll keeps unmatched targets. The entry passes "" as sOption.
    ''' </summary>
    Public Function ABSpatialJoin(ByVal pTargetDS As DatasetHandle, ByVal pJoinDS As DatasetHandle,
                                  ByVal sOutFName As String, ByVal dCutOff As Single, ByVal sJoinFields As String,
                                  ByVal bKeepAll As Boolean, ByVal sAlgOption As String, ByVal sAlgEngine As String,
                                  ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Joins statistics of the join features within dCutOff to each target, optionally with in-area/length statistics.
    ''' </summary>
    Public Function ABSpatialJoinDataStatistics(ByVal pTargetDS As DatasetHandle, ByVal pJoinDS As DatasetHandle,
                                                ByVal sOutFName As String, ByVal dCutOff As Single,
                                                ByVal sJoinFields As String, ByVal bCalcInAreaLengthStats As Boolean,
                                                ByVal sAlgOption As String, ByVal sAlgEngine As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Finds for each feature the closest other feature of the layer within dCutOff, with its distance.
    ''' </summary>
    Public Function ABClosestFeatureDistance(ByVal pInDS As DatasetHandle, ByVal sOutFName As String,
                                             ByVal dCutOff As Single, ByVal sAlgOption As String,
                                             ByVal sAlgEngine As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Finds for each input feature the nearest feature of pNearDS within dCutOff.
    ''' </summary>
    Public Function ABNear(ByVal pInDS As DatasetHandle, ByVal pNearDS As DatasetHandle, ByVal sOutFName As String,
                           ByVal dCutOff As Double, ByVal sAlgOption As String, ByVal sAlgEngine As String,
                           ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Chooses iNumFacilities facilities (pInDS) and links each customer (pNearDS) to its nearest one; returns the links.
    ''' </summary>
    Public Function ABAllocate(ByVal pInDS As DatasetHandle, ByVal pNearDS As DatasetHandle,
                               ByVal sOutLinkFN As String, ByVal sOutFacilitiesFN As String,
                               ByVal iNumFacilities As Integer, ByVal sFacNameField As String,
                               ByVal sFacTypeField As String, ByVal sCustNameField As String, ByVal dCutOff As Double,
                               ByVal bKeepCustomersLayerSref As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Draws lines from each centre to the destinations whose link value equals its own, within dCutOff.
    ''' </summary>
    Public Function ABSpiderDiagramAttributeLink(ByVal pInDS As DatasetHandle, ByVal pNearDS As DatasetHandle,
                                                 ByVal sOutFName As String, ByVal sCentersLink As String,
                                                 ByVal sDestLink As String, ByVal dCutOff As Double,
                                                 ByVal sAlgOption As String, ByVal sAlgEngine As String,
                                                 ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Draws a line from each destination to its nearest centre within dCutOff.
    ''' </summary>
    Public Function ABSpiderDiagram(ByVal pInDS As DatasetHandle, ByVal pNearDS As DatasetHandle,
                                    ByVal sOutFName As String, ByVal dCutOff As Single, ByVal sAlgOption As String,
                                    ByVal sAlgEngine As String, ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
