Namespace DataAccess
Module RandomSources
End Module
End Namespace
