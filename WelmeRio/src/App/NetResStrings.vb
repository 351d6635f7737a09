Namespace Global.WelmeRio
    ' Stand-ins for the wizards' named string modules cNetRes and ALL_OUTPUT_USAGE (SpiderAttributesWizard):
    ' the strings are not decoded, so each member gives its own name as text (cNetRes.common_word_Error =
    ' "common_word_Error"), as StringTable.Lookup gives its key. Only the members the wizards in the build read;
    ' in the wizards' own namespace, where they name them unqualified.

    Friend Module cNetRes
        Friend Const Common_index_html As String = "Common_index_html"
        Friend Const SpiderAttributesWizard_Help As String = "SpiderAttributesWizard_Help"
        Friend Const SpiderAttributesWizard_caption As String = "SpiderAttributesWizard_caption"
        Friend Const SpiderAttributesWizard_msg_destinationLinkFieldIsNotOnlayer As String = "SpiderAttributesWizard_msg_destinationLinkFieldIsNotOnlayer"
        Friend Const SpiderAttributesWizard_msg_selectDestinationLinkField As String = "SpiderAttributesWizard_msg_selectDestinationLinkField"
        Friend Const SpiderAttributesWizard_msg_selectSourceLinkField As String = "SpiderAttributesWizard_msg_selectSourceLinkField"
        Friend Const SpiderAttributesWizard_msg_sourceLinkFieldIsNotOnlayer As String = "SpiderAttributesWizard_msg_sourceLinkFieldIsNotOnlayer"
        Friend Const SpiderAttributesWizard_msg_toleranceHasNotAValidValue As String = "SpiderAttributesWizard_msg_toleranceHasNotAValidValue"
        Friend Const base_layer_not_selected As String = "base_layer_not_selected"
        Friend Const common_msg_execution_stopped_amountOfCharacters As String = "common_msg_execution_stopped_amountOfCharacters"
        Friend Const common_msg_layerCreatedSuccessfully As String = "common_msg_layerCreatedSuccessfully"
        Friend Const common_msg_layerIsNotOnGHOrNotFound As String = "common_msg_layerIsNotOnGHOrNotFound"
        Friend Const common_msg_youMustEnter As String = "common_msg_youMustEnter"
        Friend Const common_str_NameV As String = "common_str_NameV"
        Friend Const common_word_Error As String = "common_word_Error"
        Friend Const input_layer_not_selected As String = "input_layer_not_selected"
        Friend Const qGis_msg_layerIsNotWritable As String = "qGis_msg_layerIsNotWritable"
    End Module

    Friend Module ALL_OUTPUT_USAGE
        Friend Const result_lay_not_selected As String = "result_lay_not_selected"
    End Module
End Namespace
