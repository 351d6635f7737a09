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
