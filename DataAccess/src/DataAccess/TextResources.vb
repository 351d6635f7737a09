Namespace DataAccess
''' <summary>
''' Shared text resources of the engine. Its strings are read through StringDecoder, whose table is
''' not part of the project, so there is nothing to load here.
''' </summary>
Friend Module TextResources

    Friend Sub InitializeGlobals()
    End Sub

End Module
End Namespace
