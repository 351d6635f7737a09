Option Strict On

Namespace DataAccess
Module StateCopyModule
End Module
End Namespace
