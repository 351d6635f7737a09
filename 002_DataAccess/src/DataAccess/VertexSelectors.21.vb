Option Strict On

' Workers of VertexSelectors that the entry points of AlneRix/CYVOVOOutRun.21.vb call.

Namespace DataAccess
Partial Module VertexSelectors

    ''' <summary>
    ''' Assigns customers to iNumFacilities facilities over the network; returns the links, also writes the facilities.
    ''' </summary>
    Public Function generateNetworkAllocationLinks(ByVal theNetwork As GalneVio.Network,
                                                   ByVal destinationsDataset As DatasetHandle,
                                                   ByVal originsDataset As DatasetHandle, ByVal sOutLinkFN As String,
                                                   ByVal sOutFacilitiesFN As String, ByVal iNumFacilities As Integer,
                                                   ByVal dNetTol As Double, ByVal barriersDataset As DatasetHandle,
                                                   ByVal barriersDirectionField As String,
                                                   ByVal sFacNameField As String, ByVal sFacTypeField As String,
                                                   ByVal sCustNameField As String, ByVal dCutOff As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
