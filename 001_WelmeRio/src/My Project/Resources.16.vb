Namespace My.Resources
    ''' <summary>
    ''' The named text resources Points2PiesWizard reads; each gives its own name as text, as hidden
    ''' strings give their keys.
    ''' </summary>
    Partial Friend Module Resources
        Friend Const selectSourceLayer As String = "selectSourceLayer"
        Friend Const errorHeader As String = "errorHeader"
        Friend Const cannotDeleteFile As String = "cannotDeleteFile"
        Friend Const layerNotSelected As String = "layerNotSelected"
        Friend Const layerNotExists As String = "layerNotExists"
        Friend Const resultFileNotDefined As String = "resultFileNotDefined"
    End Module
End Namespace
