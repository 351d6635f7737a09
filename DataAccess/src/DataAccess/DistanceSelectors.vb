Option Strict On

Namespace DataAccess
Partial Module DistanceSelectors
End Module
End Namespace
