Option Strict On

Namespace DataAccess
Module VertexSelectors
End Module
End Namespace
