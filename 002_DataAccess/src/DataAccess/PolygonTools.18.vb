Option Strict On

' Workers of PolygonTools that the entry points of AlneRix/CYVOVOOutRun.18.vb call.

Namespace DataAccess
Partial Module PolygonTools

    ''' <summary>
    ''' Adds area, perimeter and shape measures (depth, fractal optional) to each polygon.
    ''' </summary>
    Public Function General_PolygonCharacteristics(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                                   ByVal bCalculateDepth As Boolean, ByVal bCalculateFract As Boolean,
                                                   ByVal iPrecision As Integer) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Removes holes smaller than dAreaTol.
    ''' </summary>
    Public Function General_FillPolygonHoles(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                             ByVal dAreaTol As Double, ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Dissolves polygons sharing the dissolve field values, with optional statistics.
    ''' </summary>
    Public Function General_DissolvePolygons(ByVal ogDSInVect As DatasetHandle, ByVal sOutFName As String,
                                             ByVal sDissolveFields As String, ByVal sStatisticsFields As String,
                                             ByVal bCreateMultipart As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
