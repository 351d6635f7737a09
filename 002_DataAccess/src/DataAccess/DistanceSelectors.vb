Option Strict On

Namespace DataAccess
Module DistanceSelectors
End Module
End Namespace
