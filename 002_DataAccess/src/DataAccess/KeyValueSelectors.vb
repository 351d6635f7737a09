Option Strict On

Namespace DataAccess
Module KeyValueSelectors
End Module
End Namespace
