Option Strict On

' Workers of GeoprocessingTools that the entry points of AlneRix/CYVOVOOutRun.15.vb call.

Namespace DataAccess
Partial Module GeoprocessingTools

    ''' <summary>
    ''' Cleans the lines within dFuzzy (intersect, merge, drop duplicates into sDuplFName).
    ''' </summary>
    Public Function CleanPolylinesRMerge(ByVal pInTL As DatasetHandle, ByVal sOutFName As String,
                                         ByVal dFuzzy As Double, ByVal sDuplFName As String,
                                         ByVal sSortField As String, ByVal sRMergedLayer As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
