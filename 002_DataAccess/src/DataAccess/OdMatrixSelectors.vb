Option Strict On

Namespace DataAccess
Module OdMatrixSelectors
End Module
End Namespace
