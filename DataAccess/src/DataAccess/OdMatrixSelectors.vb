Option Strict On

Namespace DataAccess
Partial Module OdMatrixSelectors
End Module
End Namespace
