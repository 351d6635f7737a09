Option Strict On

' Workers of GenerateConverter that the entry points of AlneRix/CYVOVOOutRun.8.vb call.

Namespace DataAccess
Partial Module GenerateConverter

    ''' <summary>
    ''' Reads an ARC/INFO GENERATE text file into point, line or polygon features; pReferenceSR may be Nothing.
    ''' </summary>
    Public Function ReadGenerate(ByVal sInFileName As String, ByVal sOutFName As String,
                                 ByVal sGeometryType As String, ByVal bZ As Boolean, ByVal bM As Boolean,
                                 ByVal bAttributes As Boolean, ByVal bForce As Boolean,
                                 ByVal pReferenceSR As OSGeo.OSR.SpatialReference) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the dataset as GENERATE text with the delimiter, optional attributes and envelopes, at iPrec digits.
    ''' </summary>
    Public Function WriteGenerate(ByVal pInDS As DatasetHandle, ByVal sOutFName As String, ByVal sDelimiter As String,
                                  ByVal bAttributes As Boolean, ByVal bEnv As Boolean, ByVal iPrec As Integer) As Boolean
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
