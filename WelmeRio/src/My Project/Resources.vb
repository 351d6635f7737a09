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

        ''' <summary>
        ''' ImportFromWFSServer: its connections are the store WFSServerRegPath (a key of the saved
        ''' connections), strWFSDefaultEndPoint the default address it reads them with, and
        ''' strWFileProt the scheme of its help page. The texts give their own names.
        ''' </summary>
        Friend Const WFSServerRegPath As String = "WFSServers"
        Friend Const strWFSDefaultEndPoint As String = "http://127.0.0.1/wfs"
        Friend Const strWFileProt As String = "file://"
        Friend Const strDirName As String = "strDirName"
        Friend Const strHTMLFileWFSServer As String = "strHTMLFileWFSServer"
        Friend Const strLaunchImportWFSService As String = "strLaunchImportWFSService"
        Friend Const str00024 As String = "str00024"
        Friend Const str00028 As String = "str00028"
        Friend Const str00147 As String = "str00147"
        Friend Const str00209 As String = "str00209"
        Friend Const str00414 As String = "str00414"
        Friend Const str00475 As String = "str00475"
        Friend Const str00476 As String = "str00476"

        ''' <summary>
        ''' ImportGeoJsonWizard: srvHtmlHelpBegin is the scheme of its help page, frmFileTypeGeoJSON
        ''' the filter of its file dialog. Its "Coordinate system" choices (fld*Name) and texts give
        ''' their own names.
        ''' </summary>
        Friend Const srvHtmlHelpBegin As String = "file://"
        Friend Const frmFileTypeGeoJSON As String = "GeoJSON (*.geojson;*.json)|*.geojson;*.json"
        Friend Const hbfImportGeoJson As String = "hbfImportGeoJson"
        Friend Const fldRusName As String = "fldRusName"
        Friend Const fldMskName As String = "fldMskName"
        Friend Const fldNskName As String = "fldNskName"
        Friend Const fldGSName As String = "fldGSName"
        Friend Const frmChoiceCatalogFile As String = "frmChoiceCatalogFile"
        Friend Const msgInfImportGeoJSON As String = "msgInfImportGeoJSON"
        Friend Const resInfoCap As String = "resInfoCap"
        Friend Const fdrGeoJson As String = "fdrGeoJson"
        Friend Const msgErrorLayerCreating As String = "msgErrorLayerCreating"
        Friend Const resProgressCap As String = "resProgressCap"
        Friend Const rezOK As String = "rezOK"
        Friend Const rezProblem As String = "rezProblem"
        Friend Const msgChoiceLayer As String = "msgChoiceLayer"
        Friend Const msgUnknowLayer As String = "msgUnknowLayer"
        Friend Const msgUnknowLayerQEST As String = "msgUnknowLayerQEST"

        ''' <summary>
        ''' The named texts of ReverseGeocodeWizard and PointIntersectionWizard: each gives its own name,
        ''' as hidden strings give their keys; strHFILE is the scheme of the help page's address.
        ''' </summary>
        Friend Const ErrMsg18 As String = "ErrMsg18"
        Friend Const ErrMsg21 As String = "ErrMsg21"
        Friend Const ErrMsg31 As String = "ErrMsg31"
        Friend Const ErrMsg33 As String = "ErrMsg33"
        Friend Const ErrMsg34 As String = "ErrMsg34"
        Friend Const ErrMsg35 As String = "ErrMsg35"
        Friend Const ErrMsg36 As String = "ErrMsg36"
        Friend Const InfoMsg11 As String = "InfoMsg11"
        Friend Const InfoMsg12 As String = "InfoMsg12"
        Friend Const InfoMsg17 As String = "InfoMsg17"
        Friend Const InfoMsg32 As String = "InfoMsg32"
        Friend Const ReverseOption1 As String = "ReverseOption1"
        Friend Const ReverseOption2 As String = "ReverseOption2"
        Friend Const ReverseOption3 As String = "ReverseOption3"
        Friend Const ReverseOption4 As String = "ReverseOption4"
        Friend Const ReverseOption5 As String = "ReverseOption5"
        Friend Const ReverseOption6 As String = "ReverseOption6"
        Friend Const UsrHlpDir_PointIntersectionWizard As String = "UsrHlpDir_PointIntersectionWizard"
        Friend Const UsrHlpHtml_Lico As String = "UsrHlpHtml_Lico"
        Friend Const strCHOOSEONEINPUTLAYER As String = "strCHOOSEONEINPUTLAYER"
        Friend Const strCHOOSEONEOUTPUTLAYER As String = "strCHOOSEONEOUTPUTLAYER"
        Friend Const strINPUTBADNAME As String = "strINPUTBADNAME"
        Friend Const strNOTALLOWED As String = "strNOTALLOWED"
        Friend Const strLYROK As String = "strLYROK"
        Friend Const strLYRNOTOK As String = "strLYRNOTOK"
        Friend Const oTestGW As String = "oTestGW"
        Friend Const strHFILE As String = "file:///"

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

        ' SnapPolygonsWizard's named texts (plain: each name says its text).
        Friend Const MsgNoLayerSelected As String = "No input layer selected"
        Friend Const Exception As String = "Error"
        Friend Const saveCanceled As String = "Saving cancelled, the layer cannot be written: "
        Friend Const msgReturnOk As String = "Polygons snapped successfully"
        Friend Const reEx As String = "Snapping failed; the log holds the reason"
        Friend Const warnSelectLayer As String = "Select the input layer"
        Friend Const layerNoValid As String = "The input layer is not valid"
        Friend Const NoRefLayerSelected As String = "Select the reference layer"
        Friend Const refLayerNoValid As String = "The reference layer is not valid"
        Friend Const warnInsertToleranceValue As String = "Enter a tolerance greater than zero"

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
    ' OrderFieldsWizard's named resource groups; each text gives its own name.
    Friend Module ResOrderFieldsWizard
        Friend Const OrderFieldsWizardPath As String = "OrderFieldsWizardPath"
        Friend Const FILE_HELP_CATEGORY_HTML As String = "FILE_HELP_CATEGORY_HTML"
    End Module
    Friend Module ResWizardMessage
        Friend Const MSG_WZ_MISSING_INPUT_miss As String = "MSG_WZ_MISSING_INPUT_miss"
        Friend Const MSG_SDSW_LAYER_NOT_PRESENT As String = "MSG_SDSW_LAYER_NOT_PRESENT"
        Friend Const MSG_WZ_INPUT_EMPTY_miss As String = "MSG_WZ_INPUT_EMPTY_miss"
        Friend Const MSG_WZ_INPUT_INEXISTENT_miss As String = "MSG_WZ_INPUT_INEXISTENT_miss"
        Friend Const MSG_WZ_OUTPUT_EMPTY_miss As String = "MSG_WZ_OUTPUT_EMPTY_miss"
        Friend Const MSG_dissolveFieldsEmpty_WZ As String = "MSG_dissolveFieldsEmpty_WZ"
    End Module
    Friend Module ResMain
        Friend Const Waiting As String = "Waiting"
    End Module
    Friend Module ResCommandName
        Friend Const ORDER_FIELDS As String = "ORDER_FIELDS"
    End Module
    Friend Module ResModalBox
        Friend Const OPERATION_COMPLETE_successfully As String = "OPERATION_COMPLETE_successfully"
        Friend Const ERROR_OCCURRED_DURING_OPERATION_occurred As String = "ERROR_OCCURRED_DURING_OPERATION_occurred"
    End Module

    ''' <summary>
    ''' EliminatepolygonsWizard's texts. Str_SelectOuter, the layer name and Str_SelectMid make the
    ''' start of its count query, to which it adds Str_AND and the user's condition; the Min/Max
    ''' labels are read back after ": "; the other texts give their own names.
    ''' </summary>
    Friend Module ResourceCYVOVO
        Friend Const Str_Information As String = "Information"
        Friend Const Str_AND As String = " AND "
        Friend Const Str_CannotOverwrite As String = "Str_CannotOverwrite"
        Friend Const Str_EliminateX As String = "Str_EliminateX"
        Friend Const Str_Eliminate_FieldRequired As String = "Str_Eliminate_FieldRequired"
        Friend Const Str_Eliminate_FieldsRequired As String = "Str_Eliminate_FieldsRequired"
        Friend Const Str_Eliminate_InputRequired As String = "Str_Eliminate_InputRequired"
        Friend Const Str_Eliminate_InputRequiredWrongName As String = "Str_Eliminate_InputRequiredWrongName"
        Friend Const Str_Eliminate_Max As String = "Max: "
        Friend Const Str_Eliminate_Mean As String = "Str_Eliminate_Mean"
        Friend Const Str_Eliminate_MeanName As String = "Str_Eliminate_MeanName"
        Friend Const Str_Eliminate_MeanThickness As String = "Str_Eliminate_MeanThickness"
        Friend Const Str_Eliminate_Min As String = "Min: "
        Friend Const Str_Eliminate_OutputRequired As String = "Str_Eliminate_OutputRequired"
        Friend Const Str_Eliminate_SelectInputLayer As String = "Str_Eliminate_SelectInputLayer"
        Friend Const Str_Eliminate_SelectionMissing As String = "Str_Eliminate_SelectionMissing"
        Friend Const Str_Eliminate_SelectionMissingAlt As String = "Str_Eliminate_SelectionMissingAlt"
        Friend Const Str_Eliminate_ValueTooBig As String = "Str_Eliminate_ValueTooBig"
        Friend Const Str_Eliminate_ValueTooLow As String = "Str_Eliminate_ValueTooLow"
        Friend Const Str_OperationFailed As String = "Str_OperationFailed"
        Friend Const Str_SelectMid As String = " WHERE 1=1"
        Friend Const Str_SelectOuter As String = "SELECT * FROM "
        Friend Const Str_SuccessfulOperation As String = "Str_SuccessfulOperation"
        Friend Const Str_SuccessfulOperation_result_empty As String = "Str_SuccessfulOperation_result_empty"
    End Module
End Namespace
