Option Strict On

' Workers of PolygonTools that the entry points of AlneRix/CYVOVOOutRun.20.vb call.

Namespace DataAccess
Partial Module PolygonTools

    ''' <summary>
    ''' Covers each polygon with triangles.
    ''' </summary>
    Public Function bTriangulatePolygons(ByVal pDS As DatasetHandle, ByVal sOutFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
