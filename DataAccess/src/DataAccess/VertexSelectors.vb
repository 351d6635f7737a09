Option Strict On

Namespace DataAccess
Partial Module VertexSelectors
End Module
End Namespace
