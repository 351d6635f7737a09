Option Strict On

' Workers of PolygonTools that the entry points of AlneRix/CYVOVOOutRun.24.vb call.

Namespace DataAccess
Partial Module PolygonTools

    ''' <summary>
    ''' Splits each polygon into a fixed or field-given number of parts, copying the listed fields.
    ''' </summary>
    Public Function SubdividePolygons(ByVal eInLayer As DatasetHandle, ByVal sOutFName As String,
                                      ByVal iNumberSubdivisionsField As String, ByVal iNumberSubdivisions As Integer,
                                      ByVal lstFieldsToProp As List(Of String)) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
