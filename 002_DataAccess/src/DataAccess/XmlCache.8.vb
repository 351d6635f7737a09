Option Strict On

' Workers of XmlCache that the entry points of AlneRix/CYVOVOOutRun.8.vb call.

Namespace DataAccess
Partial Module XmlCache

    ''' <summary>
    ''' Reads the KML/KMZ features into datasets in the workspace.
    ''' </summary>
    Public Function ImportKml(ByVal sInFile As String, ByVal sOutWorkspaceName As String) As Boolean
        Throw New NotImplementedException()
    End Function

End Module
End Namespace
