Namespace My.Resources
    ''' <summary>
    ''' The program's own named text resources (PointGridsInPolygonsWizard). The two tangent angle
    ''' sources are the strings the square grids wizard hands the engine for the same choices
    ''' (StringTable entries 106141 and 106118), which the engine compares with.
    ''' </summary>
    Friend Module Resources
        Friend Const rsAngleFromText As String = "Значение угла"
        Friend Const rsAngleFromAttributeText As String = "Угол из поля"
        Friend ReadOnly rsAngleFromTangent As String = Global.App.StringTable.Lookup(106141)
        Friend ReadOnly rsAngleFromTan4 As String = Global.App.StringTable.Lookup(106118)
        Friend Const rsLayerNameNotFilled As String = "Не задан входной слой"
        Friend Const rsBadLayerName As String = "Не задано имя слоя"
        Friend Const rsLayerForNameNotFound As String = "Слой с таким именем не найден"
        Friend Const rsNoResultLayer As String = "Не задан выходной слой"
        Friend Const rsNoForSizeLayer As String = "Нет слоя для размера ячейки"
        Friend Const rsFieldSizeIsInvalid As String = "Неверный размер ячейки"
        Friend Const rsNoFieldForAngle As String = "Нет поля для угла кадра"
        Friend Const rsSuccessfullyFinish As String = "Выполнено успешно"
        Friend Const rsFinishedWithError As String = "Завершено с ошибкой"

        ''' <summary>
        ''' The program's own named text resources of BatchEraseWizard, SplitByLocationWizard and
        ''' TransferPolygonAttributesWizard, in each wizard's language.
        ''' </summary>
        Friend Const ETToolName As String = "Batch Erase"
        Friend Const ET_BatchErase_Msg As String = "Batch erase failed; the log holds the reason."

        Friend Const it_is_need_to_define_input_lay_part_1 As String = "Сначала задайте входной слой"
        Friend Const it_is_need_to_define_input_lay_part_2 As String = "Входной слой"
        Friend Const choice_directory_output_layer As String = "Папка для выходных слоёв"
        Friend Const not_exists_directory_output As String = "Папка не существует: "
        Friend Const lawysplitter As String = "Разделение слоя по зонам"
        Friend Const successful_result As String = "Выполнено успешно"
        Friend Const error_execution As String = "Ошибка выполнения"
        Friend Const input_layer_not_defined As String = "Не задан входной слой"
        Friend Const error_base_fileName As String = "Входной слой не найден"
        Friend Const path_output_directory_not_defined As String = "Не задана папка для выходных слоёв"

        Friend Const strTitle As String = "Transfer Polygon Attributes"
        Friend Const MsgPickInput As String = "Select the input layer"
        Friend Const MsgInputNotExist As String = "The selected input layer does not exist"
        Friend Const MsgSelResult As String = "Select the result layer"
        Friend Const MsgLayerExist As String = "The layer exists and cannot be overwritten: "
        Friend Const MsgCleanUp As String = "Attributes transferred."
        Friend Const MsgNoCleanUp As String = "Attributes were not transferred; the log holds the reason."

        ' ZCharsWizard's numbered (hidden) texts and its run name: each gives its own name.
        Friend Const str00012 As String = "str00012"
        Friend Const str00165 As String = "str00165"
        Friend Const str00182 As String = "str00182"
        Friend Const str00271 As String = "str00271"
        Friend Const str00373 As String = "str00373"
        Friend Const str00374 As String = "str00374"
        Friend Const str00375 As String = "str00375"
        Friend Const str00378 As String = "str00378"
        Friend Const msgChezMill As String = "msgChezMill"

        ''' <summary>
        ''' The named text resources Points2PiesWizard reads; each gives its own name as text, as hidden
        ''' strings give their keys.
        ''' </summary>
        Friend Const selectSourceLayer As String = "selectSourceLayer"
        Friend Const errorHeader As String = "errorHeader"
        Friend Const cannotDeleteFile As String = "cannotDeleteFile"
        Friend Const layerNotSelected As String = "layerNotSelected"
        Friend Const layerNotExists As String = "layerNotExists"
        Friend Const resultFileNotDefined As String = "resultFileNotDefined"

        ' CheckForLoopsWizard's success text gives its own name.
        Friend Const ResultSDNLoops As String = "ResultSDNLoops"
    End Module
    Friend Module ETExceptionsMessages
        Friend Const BuffMsg As String = "Choose the erase layer first."
        Friend Const BuffMsgCaption As String = "Batch Erase"
        Friend Const pathNoChooseText As String = "The folder does not exist: "
    End Module

    Friend Module TorvaRiaWinMessages
        Friend Const ETPROCESS_SUCCESSFUL As String = "Process completed successfully."
    End Module

    Friend Module TorvaRiaWinErrorMessages
        Friend Const noExtension As String = "The extension licence is missing: this install is unregistered."
    End Module
End Namespace
