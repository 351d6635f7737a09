Option Strict On

Namespace DataAccess
Partial Module DataSelectors
End Module
End Namespace
