Option Strict On

Namespace DataAccess
Partial Module StateCopyModule
End Module
End Namespace
