Option Strict On

' Workers of DataSelectors that the entry points of AlneRix/CYVOVOOutRun.23.vb call.

Namespace DataAccess
Partial Module DataSelectors

    ''' <summary>
    ''' Writes the sinks to sSinksLayerName and a catchment id for each link; bariersLayer may be Nothing.
    ''' </summary>
    Public Function DelineateCatchment(ByVal dsNet As GalneVio.Network, ByVal sOutFName As String,
                                       ByVal sSinksLayerName As String, ByVal bariersLayer As DatasetHandle) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
