Option Strict On

Namespace DataAccess
Module DataSelectors
End Module
End Namespace
