Option Strict On

' Workers of AttributeTransferTool that the entry points of AlneRix/CYVOVOOutRun.24.vb call.

Namespace DataAccess
Partial Module AttributeTransferTool

    ''' <summary>
    ''' Joins natural (Voronoi) neighbour points with lines no longer than dCutOff.
    ''' </summary>
    Public Function VoronoiDiagramToLines(ByVal eInLayer As DatasetHandle, ByVal sOutFName As String,
                                          ByVal dCutOff As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
