Namespace DataAccess
Partial Module MiscConstants
    ''' <summary>
    ''' Private to the module, so any MiscConstants partial file can read it.
    ''' </summary>
    Private Const DefaultCount As Integer = 7
End Module
End Namespace
