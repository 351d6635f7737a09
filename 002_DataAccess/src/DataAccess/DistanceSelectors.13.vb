Option Strict On

' Workers of DistanceSelectors that the entry points of AlneRix/CYVOVOOutRun.13.vb call.

Namespace DataAccess
Partial Module DistanceSelectors

    ''' <summary>
    ''' Copies the lines, reversing those matching sSQLExpression.
    ''' </summary>
    Public Function SelectAndFlip(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                  ByVal sSQLExpression As String, ByVal sAlias As String, ByVal sCategory As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Removes or snaps dangling lines shorter than dDanglingTol; the entry passes False as bOption.
    ''' </summary>
    Public Function CleanDangles(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                 ByVal dDanglingTol As Double, ByVal bNearest As Boolean, ByVal bOption As Boolean,
                                 ByVal dFuzzy As Double) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Merges lines meeting at pseudo nodes whose dissolve fields are equal, applying the update rules.
    ''' </summary>
    Public Function CleanPseudoNodes(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                     ByVal lstDissolveFields As List(Of String),
                                     ByVal dictUpdateRules As Dictionary(Of String, String)) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Buffers lines on one or both sides with round or flat ends, optionally dissolving with statistics.
    ''' </summary>
    Public Function BufferPolylines(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                    ByVal sSideOption As String, ByVal bEndOption As Boolean,
                                    ByVal dBufferDistance As Double, ByVal sBufferField As String,
                                    ByVal bDissolve As Boolean, ByVal sDissolveFields As String,
                                    ByVal sStatisticsFields As String, ByVal bCreateMultipart As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Adds nodes at line intersections, writing sOutFName and sRenodedFName.
    ''' </summary>
    Public Function RenodePolylines(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                    ByVal sRenodedFName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the dangling, pseudo and/or regular nodes of the lines.
    ''' </summary>
    Public Function ExportNodes(ByVal pInDataset As DatasetHandle, ByVal sOutFName As String,
                                ByVal bDangling As Boolean, ByVal bPseudo As Boolean, ByVal bRegular As Boolean,
                                ByVal sLinkField As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
