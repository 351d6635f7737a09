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

        ''' <summary>
        ''' The connection dialog (frmETAddConnection) and the server wizards: the connection types
        ''' it branches on are the stores the wizards open it with (PostGIS = StringTable entry 9978,
        ''' ArcGIS Server = entry 9551), and a PostGIS connection keeps server and database joined by
        ''' str16966, the separator the PostGIS wizards split it with (and join their layer lists with,
        ''' for the engine). The other numbered texts give their own names.
        ''' </summary>
        Friend ReadOnly str15584 As String = Global.App.StringTable.Lookup(9978)
        Friend ReadOnly str09839 As String = Global.App.StringTable.Lookup(9551)
        Friend Const str16966 As String = ";"
        Friend Const str09941 As String = "str09941"
        Friend Const str16717 As String = "str16717"
        Friend Const str11340 As String = "str11340"
        Friend Const str16977 As String = "str16977"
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
