Option Strict On

' Workers of StateCopyModule that the entry points of AlneRix/CYVOVOOutRun.15.vb call.

Namespace DataAccess
Partial Module StateCopyModule

    ''' <summary>
    ''' Copies the features with Z and M removed.
    ''' </summary>
    Public Function Convert3DTo2DShape(ByVal pInTL As DatasetHandle, ByVal sOutFName As String, ByVal sFixM As String,
                                       ByVal sZMShpFolder As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
