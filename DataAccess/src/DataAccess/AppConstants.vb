Namespace DataAccess
''' <summary>
''' Process-wide flags of the engine.
''' </summary>
Friend Class AppConstants
    ''' <summary>
    ''' True once runtime licence limits are applied; no runtime licence exists here.
    ''' </summary>
    Friend Shared _limitsApplied As Boolean = False
End Class
End Namespace
