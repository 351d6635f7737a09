Option Strict On

' Workers of FormatConverter that the entry points of AlneRix/CYVOVOOutRun.9.vb call.

Namespace DataAccess
Partial Module FormatConverter

    ''' <summary>
    ''' Converts the MapInfo dataset to sOutFName.
    ''' </summary>
    Public Function ConvertMapInfo(ByVal dsIn As DatasetHandle, ByVal sOutFName As String) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Converts the DXF file to sOutFName.
    ''' </summary>
    Public Function ConvertDxf(ByVal sInCADFileName As String, ByVal sOutFName As String) As Boolean
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
