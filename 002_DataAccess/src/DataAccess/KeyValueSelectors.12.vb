Option Strict On

' Workers of KeyValueSelectors that the entry points of AlneRix/CYVOVOOutRun.12.vb call.

Namespace DataAccess
Partial Module KeyValueSelectors

    ''' <summary>
    ''' Gives each point the address interpolated on the nearest street segment within dSearchTol.
    ''' </summary>
    Public Function ReversedGeocoding(ByVal srcFeatLay As DatasetHandle, ByVal refFeatLay As DatasetHandle,
                                      ByVal sOutFName As String, ByVal dSearchTol As Single, ByVal sType As String,
                                      ByVal sAbbreviations As Dictionary(Of String, String),
                                      ByVal aAdditionalFieldList As List(Of String), ByVal bKeepSourceSref As Boolean) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Draws a perpendicular from each feature to the nearest reference line within dSearchTol.
    ''' </summary>
    Public Function PerpendicularsToPolylines(ByVal srcFeatLay As DatasetHandle, ByVal refFeatLay As DatasetHandle,
                                              ByVal sOutFName As String, ByVal dSearchTol As Single,
                                              ByVal bKeepSourceSref As Boolean, ByVal sOutIDLinkFieldName As String,
                                              ByVal sInFromDateFieldName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Writes the intersection points of the input and reference features.
    ''' </summary>
    Public Function PointIntersection(ByVal srcFeatLay As DatasetHandle, ByVal refFeatLay As DatasetHandle,
                                      ByVal sOutFName As String, ByVal bTransferSourceAttributes As Boolean,
                                      ByVal sOutIDLinkFieldName As String, ByVal sInFromDateFieldName As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Drops points within dTol of a kept point, optionally writing links to sOutLinkName.
    ''' </summary>
    Public Function ThinPointFeatureClass(ByVal srcFeatLay As DatasetHandle, ByVal sOutFName As String,
                                          ByVal dTol As Double, ByVal sOutLinkName As String, ByVal sType As String,
                                          ByVal sOutIDLinkFieldName As String, ByVal sOption As String) As DatasetHandle
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
