Option Strict On

Namespace DataAccess
Partial Module KeyValueSelectors
End Module
End Namespace
