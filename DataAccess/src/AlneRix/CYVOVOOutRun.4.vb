Option Strict Off
Option Explicit On
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun


    ''' <summary>
    ''' СОЗДАНИЕ КОРОТКИХ ВЕКТОРОВ, СОЕДИНЯЮЩИХ ТОЧКИ К БЛИЖАЙШЕЙ ТОЧЕЧНОЙ СЕТИ
    ''' - входной набор данных - точки пикетажа, подлежащие соединению
    ''' - выходной набор данных - создаваемые векторы
    ''' </summary>
    ''' <param name="sInDatasetName">(входной параметр)
    ''' ИМЯ ВХОДНОГО существующего набора данных - векторный слой с точками пикетажа, которые подлежат соединению</param>
    ''' <param name="sOutFName">(входной параметр)
    ''' ИМЯ выходного векторного слоя</param>
    ''' <param name="dCutOff">(входной параметр)
    ''' длина векторов, образованных от точек пикетажа в метрах</param>
    ''' <returns>ЦЕЛОЕ
    ''' 0 - нормальное завершение работы
    ''' 1 - ошибочное завершение работы</returns>
    ''' <remarks></remarks>
    Public Function FindClosestPoint(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dCutOff As Double) As Integer
        ' Runs the nearest-point connector job. It checks that the input exists and has the
        ' required type, applies the license and feature limits, and refuses an existing output.
        ' Only then does it call the tool. dCutOff goes to the tool as given, with no range check,
        ' so zero or negative values are not stopped here. The function returns 0 only when the
        ' tool hands back a dataset; every other path returns 1.
        Dim sMsgHeader As String = StringDecoder.Decode(58232)
        Dim sProcName As String = StringDecoder.Decode(58265)
        Dim sModuleName As String = StringDecoder.Decode(2640)
        Dim bContinue As Boolean

        'рабочие переменные
        Dim bSuccess As Boolean
        Dim sNotification As String

        'входной набор
        Dim oInDS As DatasetHandle = Nothing

        Try

            'причина отказа в обработке
            Dim sReason As String

            Dim bLicenseMsg As Boolean
            Dim nFeatureCount As Long

            'выходной набор
            Dim oOutDS As DatasetHandle

            sReason = String.Empty

            'ПРОВЕРКА НАЛИЧИЯ ВХОДНОГО НАБОРА ДАННЫХ
            oInDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' The missing-input and wrong-type exits log with False as the third argument and
            ' write no run report. The later checks log through the common path at the end
            ' instead.
            If oInDS Is Nothing Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(14454) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                FindClosestPoint = 1
                Exit Function
            End If


            'проверка типа входного набора данных
            If DatasetKind.GetDatasetType(oInDS) <> StringDecoder.Decode(324) Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(3411) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                FindClosestPoint = 1
                Exit Function
            End If


            'ПРОВЕРКА ЛИЦЕНЗИИ
            LicenseChecker.RefreshLicense()
            ' This sum is read right after CheckLicense and must come to exactly 10. Any other
            ' total, above or below, shows the license message and rejects the run.
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseMsg = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sReason = StringDecoder.Decode(55714)
                bContinue = False
            Else
                ' Below full license level the job runs only when the extension is present, and
                ' even then only on small inputs.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'ограничение числа объектов входного набора
                        nFeatureCount = oInDS.ActiveLayer.GetFeatureCount(1)
                        ' The limit is strict: 100 features pass and 101 fail. GetFeatureCount(1)
                        ' is the OGR forced count, so the driver may scan the whole layer when it
                        ' has no cheap count.
                        If nFeatureCount > 100 Then
                            sReason = StringDecoder.Decode(55755)
                            bContinue = False
                        Else
                            bContinue = True
                        End If
                    Else
                        sReason = StringDecoder.Decode(55866)
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If


            'проверка наличия существующего (или отсутствия) файла выходного набора данных
            If bContinue Then
                ' This check runs only when the license allowed the job, so a license reason
                ' already in sReason is never overwritten. An existing output makes the job fail
                ' instead of overwriting it.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sReason = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If


            'УСТАНОВКИ ОКРУЖЕНИЯ ДЛЯ ГЕОПРОЦЕССИНГА
            bSuccess = EnvironmentSetup.InitializeEnvironment()
            ' Both environment calls run even when a check above has already rejected the job.
            ' Their results are not looked at before the tool is called.
            bSuccess = EnvironmentSetup.InitializeEnvironment()


            ' From here on, every path returns 1 except a non-Nothing result from the tool.
            If bContinue Then
                'начало записи в лог-файл
                sNotification = StringDecoder.Decode(42845)
                GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                ' СОЗДАНИЕ КОРОТКИХ ВЕКТОРОВ, СОЕДИНЯЮЩИХ ТОЧКИ К БЛИЖАЙШЕЙ ТОЧЕЧНОЙ СЕТИ
                oOutDS = GeoprocessingTools.FindClosestPoint(oInDS, sOutFName, dCutOff)

                'проверка успешности выполнения процесса
                If Not (oOutDS Is Nothing) Then

                    ' Release the layer before its dataset, because in GDAL/OGR the layer belongs
                    ' to the dataset. Closing the dataset is what flushes the new output to disk.
                    oOutDS.ActiveLayer.Dispose()
                    oOutDS.Dataset.Dispose()

                    GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sInDatasetName, sOutFName, CStr(True), "", "")

                    sNotification = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                    sNotification = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                    'присвоение кода завершения
                    FindClosestPoint = 0
                    Exit Function
                End If

                ' This is reached only when the tool returned Nothing after every check passed.
                ' sReason is still empty here, so the log gets the fixed prefix with nothing after
                ' it.
                GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sInDatasetName, sOutFName, CStr(False), "", "")

                'вых. сообщение
                sNotification = StringDecoder.Decode(36796) + sReason
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                sNotification = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                'присвоение кода завершения
                FindClosestPoint = 1
                Exit Function
            End If

            'вых. сообщение
            sNotification = StringDecoder.Decode(36796) + sReason
            ' This is the rejection path from the license or output check. No run report is
            ' written, and sReason holds whichever reason was set last.
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            sNotification = StringDecoder.Decode(55933)
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

            'присвоение кода завершения
            FindClosestPoint = 1
            Exit Function

        Catch ex As Exception
            'вых. сообщение
            sNotification = ex.Message + NativeMethods.GetLastErrorMessage()
            'запись в лог-файл и выход
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            'присвоение кода завершения
            FindClosestPoint = 1
            ' Any exception from the checks, the environment setup or the tool ends here with 1,
            ' and no run report is written.
            Exit Function
        Finally
            ReleaseDataset(oInDS)
        End Try


    End Function

    ''' <summary>
    ''' СОЗДАНИЕ КОРОТКИХ ВЕКТОРОВ, СОЕДИНЯЮЩИХ ТОЧКИ К
    ''' БЛИЖАЙШЕЙ ТОЧЕЧНОЙ СЕТИ И/ИЛИ К ЛЮБОГО ПОЗИЦИОННОГО ТИПА ЗАМКНУТЫМ ПОЛИЛИНИЯМ
    ''' - входной набор данных - точки пикетажа, подлежащие соединению
    ''' - выходной набор данных - создаваемые векторы
    ''' </summary>
    ''' <param name="sInDatasetName">(входной параметр)
    ''' ИМЯ ВХОДНОГО существующего набора данных - векторный слой с точками пикетажа, которые подлежат соединению</param>
    ''' <param name="sOutFName">(входной параметр)
    ''' ИМЯ выходного векторного слоя</param>
    ''' <param name="dCutOff">(входной параметр)
    ''' Длина искомых коротких векторов</param>
    ''' <param name="bAddDuplicates">(входной параметр, необязательный, BOOLEAN)
    ''' Признак добавления повторяющихся векторов</param>
    ''' <returns>ЦЕЛОЕ
    ''' 0 - нормальное завершение работы
    ''' 1 - ошибочное завершение работы</returns>
    ''' <remarks></remarks>
    Public Function ConnectToClosestPoint(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dCutOff As Double,
                                          Optional ByVal bAddDuplicates As Boolean = False) As Integer
        ' Same checks, limits and return codes as FindClosestPoint. dCutOff and bAddDuplicates
        ' (default False) go to the tool unchanged, without a range check.
        Dim sMsgHeader As String = StringDecoder.Decode(58300)
        Dim sProcName As String = StringDecoder.Decode(58343)
        Dim sModuleName As String = StringDecoder.Decode(2640)
        Dim bContinue As Boolean

        'рабочие переменные
        Dim bSuccess As Boolean
        Dim sNotification As String

        'входной набор
        Dim oInDS As DatasetHandle = Nothing

        Try

            'причина отказа в обработке
            Dim sReason As String

            Dim bLicenseMsg As Boolean
            Dim nFeatureCount As Long

            'выходной набор
            Dim oOutDS As DatasetHandle

            sReason = String.Empty

            'ПРОВЕРКА НАЛИЧИЯ ВХОДНОГО НАБОРА ДАННЫХ
            oInDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' Early exits before the license check return 1 without writing a run report.
            If oInDS Is Nothing Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(14454) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                ConnectToClosestPoint = 1
                Exit Function
            End If


            'проверка типа входного набора данных
            If DatasetKind.GetDatasetType(oInDS) <> StringDecoder.Decode(324) Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(3411) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                ConnectToClosestPoint = 1
                Exit Function
            End If


            'ПРОВЕРКА ЛИЦЕНЗИИ
            LicenseChecker.RefreshLicense()
            ' The weighted sum must be exactly 10. Any other total shows the license message and
            ' sets the license reason.
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseMsg = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sReason = StringDecoder.Decode(55714)
                bContinue = False
            Else
                ' Without full license level the extension is required, and then each input is
                ' capped at 100 features.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'ограничение числа объектов входного набора
                        nFeatureCount = oInDS.ActiveLayer.GetFeatureCount(1)
                        ' Exactly 100 features still pass. The forced count may scan the whole
                        ' layer.
                        If nFeatureCount > 100 Then
                            sReason = StringDecoder.Decode(55755)
                            bContinue = False
                        Else
                            bContinue = True
                        End If
                    Else
                        sReason = StringDecoder.Decode(55866)
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If


            'проверка наличия существующего (или отсутствия) файла выходного набора данных
            If bContinue Then
                ' An existing output rejects the run instead of being overwritten. This is skipped
                ' after a license rejection, so that reason survives.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sReason = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If


            'УСТАНОВКИ ОКРУЖЕНИЯ ДЛЯ ГЕОПРОЦЕССИНГА
            bSuccess = EnvironmentSetup.InitializeEnvironment()
            ' These run on every path past the type check, including rejected runs.
            bSuccess = EnvironmentSetup.InitializeEnvironment()


            If bContinue Then
                'начало записи в лог-файл
                sNotification = StringDecoder.Decode(42845)
                GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                ' СОЗДАНИЕ КОРОТКИХ ВЕКТОРОВ, СОЕДИНЯЮЩИХ ТОЧКИ К БЛИЖАЙШЕЙ ТОЧЕЧНОЙ СЕТИ
                oOutDS = GeoprocessingTools.ConnectToClosestPoint(oInDS, sOutFName, dCutOff, bAddDuplicates)

                'проверка успешности выполнения процесса
                If Not (oOutDS Is Nothing) Then

                    ' Layer first, then dataset. Closing the dataset writes the output out.
                    oOutDS.ActiveLayer.Dispose()
                    oOutDS.Dataset.Dispose()

                    GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sInDatasetName, sOutFName, CStr(True), "", "")

                    sNotification = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                    sNotification = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                    'присвоение кода завершения
                    ConnectToClosestPoint = 0
                    Exit Function
                End If

                ' The tool gave no result although every check passed. sReason is empty, so only
                ' the fixed text is logged.
                GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sInDatasetName, sOutFName, CStr(False), "", "")

                'вых. сообщение
                sNotification = StringDecoder.Decode(36796) + sReason
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                sNotification = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                'присвоение кода завершения
                ConnectToClosestPoint = 1
                Exit Function
            End If

            'вых. сообщение
            sNotification = StringDecoder.Decode(36796) + sReason
            ' A license or output rejection ends here without a run report.
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            sNotification = StringDecoder.Decode(55933)
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

            'присвоение кода завершения
            ConnectToClosestPoint = 1
            Exit Function

        Catch ex As Exception
            'вых. сообщение
            sNotification = ex.Message + NativeMethods.GetLastErrorMessage()
            'запись в лог-файл и выход
            GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            'присвоение кода завершения
            ConnectToClosestPoint = 1
            Exit Function
        Finally
            ReleaseDataset(oInDS)
        End Try


    End Function

    ''' <summary>
    ''' СОЗДАНИЕ КОРОТКИХ ВЕКТОРОВ, СОЕДИНЯЮЩИХ В НЕСТРУКТУРИРОВАННЫХ 
    ''' ТОЧКАХ ИЗ ЛЮБОГО ПОЗИЦИОННОГО ТИПА ЗАМКНУТЫХ И НЕЗАМКНУТЫХ ПОЛИЛИНИЙ
    ''' - входной набор данных - точки пикетажа ЛЮБОГО ПОЗИЦИОННОГО ТИПА, 
    ''' подлежащие соединению
    ''' - выходной набор данных - создаваемые векторы
    ''' </summary>
    ''' <param name="sInDatasetName">(входной параметр)
    ''' ИМЯ ВХОДНОГО существующего набора данных - векторный слой с точками пикетажа, 
    ''' которые подлежат соединению</param>
    ''' <param name="sOutFName">(входной параметр)
    ''' ИМЯ выходного векторного слоя</param>
    ''' <param name="dMaxGap">(входной параметр)
    ''' Максимально допустимая длина создаваемых векторов в м</param>
    ''' <param name="bAvoidLoops">(входной параметр, необязательный, BOOLEAN)
    ''' Признак исключения из списка рассматриваемых соседних точек, 
    ''' имеющих общего предшественника в направлении от входной точки
    ''' </param>
    ''' <returns>ЦЕЛОЕ
    ''' 0 - нормальное завершение работы
    ''' 1 - ошибочное завершение работы</returns>
    ''' <remarks></remarks>
    Public Function ConnectUnstructuredPoints(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                              ByVal dMaxGap As Double, Optional ByVal bAvoidLoops As Boolean = False) As Integer

        ' Same flow as the other connector jobs. dMaxGap and bAvoidLoops (default False) are
        ' forwarded untouched, so a zero or negative gap is not rejected here.
        Dim sMsgHeader As String = StringDecoder.Decode(58390)
        Dim sProcName As String = StringDecoder.Decode(58441)
        Dim sModuleName As String = StringDecoder.Decode(2640)
        Dim bContinue As Boolean

        'рабочие переменные
        Dim bSuccess As Boolean
        Dim sNotification As String

        'входной набор
        Dim oInDS As DatasetHandle = Nothing

        Try

            'причина отказа в обработке
            Dim sReason As String

            Dim bLicenseMsg As Boolean
            Dim nFeatureCount As Long

            'выходной набор
            Dim oOutDS As DatasetHandle

            sReason = String.Empty

            'ПРОВЕРКА НАЛИЧИЯ ВХОДНОГО НАБОРА ДАННЫХ
            oInDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            If oInDS Is Nothing Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(14454) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                ConnectUnstructuredPoints = 1
                Exit Function
            End If


            'проверка типа входного набора данных
            If DatasetKind.GetDatasetType(oInDS) <> StringDecoder.Decode(324) Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(3411) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                ConnectUnstructuredPoints = 1
                Exit Function
            End If


            'ПРОВЕРКА ЛИЦЕНЗИИ
            LicenseChecker.RefreshLicense()
            ' Only a total of exactly 10 lets the job continue. Otherwise the license message is
            ' shown and the run is rejected.
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseMsg = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sReason = StringDecoder.Decode(55714)
                bContinue = False
            Else
                ' Below full license level the extension is required, plus the 100-feature cap on
                ' the input.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'ограничение числа объектов входного набора
                        nFeatureCount = oInDS.ActiveLayer.GetFeatureCount(1)
                        ' A count of 100 passes and 101 fails. The count is forced, so it may read
                        ' the whole layer.
                        If nFeatureCount > 100 Then
                            sReason = StringDecoder.Decode(55755)
                            bContinue = False
                        Else
                            bContinue = True
                        End If
                    Else
                        sReason = StringDecoder.Decode(55866)
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If


            'проверка наличия существующего (или отсутствия) файла выходного набора данных
            If bContinue Then
                ' This runs only after the license allowed the job. An existing output is refused,
                ' never replaced.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sReason = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If


            'УСТАНОВКИ ОКРУЖЕНИЯ ДЛЯ ГЕОПРОЦЕССИНГА
            bSuccess = EnvironmentSetup.InitializeEnvironment()
            ' Environment setup happens even for runs already rejected above.
            bSuccess = EnvironmentSetup.InitializeEnvironment()


            If bContinue Then
                'начало записи в лог-файл
                sNotification = StringDecoder.Decode(42845)
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                ' СОЗДАНИЕ КОРОТКИХ ВЕКТОРОВ, СОЕДИНЯЮЩИХ СОСЕДНИЕ ТОЧКИ
                oOutDS = GeoprocessingTools.ConnectUnstructuredPoints(oInDS, sOutFName, dMaxGap, bAvoidLoops)

                'проверка успешности выполнения процесса
                If Not (oOutDS Is Nothing) Then

                    ' Dispose the layer before the dataset that owns it. Closing the dataset
                    ' flushes the result.
                    oOutDS.ActiveLayer.Dispose()
                    oOutDS.Dataset.Dispose()

                    GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sInDatasetName, sOutFName, CStr(True), "", "")

                    sNotification = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                    sNotification = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                    'присвоение кода завершения
                    ConnectUnstructuredPoints = 0
                    Exit Function
                End If

                ' The tool returned Nothing after all checks passed. sReason is empty on this
                ' path.
                GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sInDatasetName, sOutFName, CStr(False), "", "")

                'вых. сообщение
                sNotification = StringDecoder.Decode(36796) + sReason
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                sNotification = StringDecoder.Decode(55933)
                GeneralConstants.WriteToLogFile(sNotification, "", False)

                'присвоение кода завершения
                ConnectUnstructuredPoints = 1
                Exit Function
            End If

            'вых. сообщение
            sNotification = StringDecoder.Decode(36796) + sReason
            ' License or output rejection: the reason is logged and no run report is written.
            GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            sNotification = StringDecoder.Decode(55933)
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

            'присвоение кода завершения
            ConnectUnstructuredPoints = 1
            Exit Function

        Catch ex As Exception
            'вых. сообщение
            sNotification = ex.Message + NativeMethods.GetLastErrorMessage()
            'запись в лог-файл и выход
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            'присвоение кода завершения
            ConnectUnstructuredPoints = 1
            Exit Function
        Finally
            ReleaseDataset(oInDS)
        End Try


    End Function

    ''' <summary>
    ''' ПОСТРОЕНИЕ ПОЛИГОНОВ ВЕРОЯТНОСТНОГО ВЛИЯНИЯ (МЕТОДОМ ТИССЕНА)
    ''' </summary>
    ''' <param name="sInDatasetName">(входной параметр)
    ''' ИМЯ ВХОДНОГО (существующего) набора данных - слой с точками, для 
    ''' которых требуется построить полигоны вероятностного влияния (методом Тиссена)</param>
    ''' <param name="sOutFName">(входной параметр)
    ''' Имя выходного векторного слоя</param>
    ''' <param name="dBufferDistance">(входной параметр)
    ''' Расстояние буфера в единицах измерения входного векторного слоя</param>
    ''' <param name="bAttributes">(входной параметр, необязательный, BOOLEAN)
    ''' Признак необходимости передачи выходному набору данных атрибутивной
    ''' таблицы входного набора данных
    ''' True - требуется передача атрибутики
    ''' False - передача атрибутики не требуется
    ''' </param>
    ''' <returns>ЦЕЛОЕ
    ''' 0 - нормальное завершение работы
    ''' 1 - ошибочное завершение работы</returns>
    ''' <remarks></remarks>
    Public Function BuildThiessen(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                  Optional ByVal dBufferDistance As Double = 0.0, Optional ByVal bAttributes As Boolean = True) As Integer

        ' Builds Thiessen polygons. dBufferDistance defaults to 0.0 and bAttributes to True, and
        ' both go to the tool unchanged, so a negative distance is not stopped here.
        Dim sMsgHeader As String = StringDecoder.Decode(58496)
        Dim sProcName As String = StringDecoder.Decode(58523)
        Dim sModuleName As String = StringDecoder.Decode(2640)
        Dim bContinue As Boolean

        'рабочие переменные
        Dim bSuccess As Boolean
        Dim sNotification As String

        'входной набор
        Dim oInDS As DatasetHandle = Nothing

        Try

            'причина отказа в обработке
            Dim sReason As String

            Dim bLicenseMsg As Boolean
            Dim nFeatureCount As Long

            'выходной набор
            Dim oOutDS As DatasetHandle

            sReason = String.Empty

            'ПРОВЕРКА НАЛИЧИЯ ВХОДНОГО НАБОРА ДАННЫХ
            oInDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' The type check that follows rejects only one dataset type, the code that is also
            ' given to Exists for the output. It does not require one exact type as the connector
            ' jobs do.
            If oInDS Is Nothing Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(14454) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                BuildThiessen = 1
                Exit Function
            End If


            'проверка типа входного набора данных
            If DatasetKind.GetDatasetType(oInDS) = StringDecoder.Decode(189) Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(58552) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                BuildThiessen = 1
                Exit Function
            End If


            'ПРОВЕРКА ЛИЦЕНЗИИ
            LicenseChecker.RefreshLicense()
            ' The weighted sum must equal 10 exactly. Any other total rejects the run with the
            ' license reason.
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseMsg = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sReason = StringDecoder.Decode(55714)
                bContinue = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'ограничение числа объектов входного набора
                        nFeatureCount = oInDS.ActiveLayer.GetFeatureCount(1)
                        ' Strict limit: 100 features are allowed and 101 are refused. The forced
                        ' count may scan the layer.
                        If nFeatureCount > 100 Then
                            sReason = StringDecoder.Decode(55755)
                            bContinue = False
                        Else
                            bContinue = True
                        End If
                    Else
                        sReason = StringDecoder.Decode(55866)
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If


            'проверка наличия существующего (или отсутствия) файла выходного набора данных
            If bContinue Then
                ' This is skipped after a license rejection. An existing output fails the run
                ' rather than being overwritten.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sReason = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If


            'УСТАНОВКИ ОКРУЖЕНИЯ ДЛЯ ГЕОПРОЦЕССИНГА
            bSuccess = EnvironmentSetup.InitializeEnvironment()
            ' Both setups run whatever the checks above decided.
            bSuccess = EnvironmentSetup.InitializeEnvironment()


            If bContinue Then
                'начало записи в лог-файл
                sNotification = StringDecoder.Decode(42845)
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                ' ПОСТРОЕНИЕ ПОЛИГОНОВ ВЕРОЯТНОСТНОГО ВЛИЯНИЯ (МЕТОДОМ ТИССЕНА)
                oOutDS = GeoprocessingTools.BuildThiessen(oInDS, sOutFName, dBufferDistance, bAttributes)

                'проверка успешности выполнения процесса
                If Not (oOutDS Is Nothing) Then

                    ' Release the layer before the dataset. Closing the dataset writes the
                    ' polygons to disk.
                    oOutDS.ActiveLayer.Dispose()
                    oOutDS.Dataset.Dispose()

                    GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sInDatasetName, sOutFName, CStr(True), "", "")

                    sNotification = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                    sNotification = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                    'присвоение кода завершения
                    BuildThiessen = 0
                    Exit Function
                End If

                ' Nothing came back from the tool after all checks passed. sReason is empty here,
                ' so the message is just the prefix.
                GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sInDatasetName, sOutFName, CStr(False), "", "")

                'вых. сообщение
                sNotification = StringDecoder.Decode(36796) + sReason
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                sNotification = StringDecoder.Decode(55933)
                GeneralConstants.WriteToLogFile(sNotification, "", False)

                'присвоение кода завершения
                BuildThiessen = 1
                Exit Function
            End If

            'вых. сообщение
            sNotification = StringDecoder.Decode(36796) + sReason
            ' A rejected run logs its reason here without a run report.
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            sNotification = StringDecoder.Decode(55933)
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

            'присвоение кода завершения
            BuildThiessen = 1
            Exit Function

        Catch ex As Exception
            'вых. сообщение
            sNotification = ex.Message + NativeMethods.GetLastErrorMessage()
            'запись в лог-файл и выход
            GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            'присвоение кода завершения
            BuildThiessen = 1
            Exit Function
        Finally
            ReleaseDataset(oInDS)
        End Try


    End Function

    ''' <summary>
    ''' ОПРЕДЕЛИТЬ КОНВЕКТОР, ОХВАТЫВАЮЩИЙ ВХОДНОЙ ТОЧЕЧНЫЙ НАБОР ДАННЫХ
    ''' </summary>
    ''' <param name="sInDatasetName">(входной параметр)
    ''' ИМЯ ВХОДНОГО существующего набора данных - векторный слой 
    ''' с точками пикетажа, по которому строится конвектор - 
    ''' выпуклая оболочка точек пикетажа</param>
    ''' <param name="sOutFName">(входной параметр)
    ''' Имя выходного векторного слоя</param>
    ''' <returns>ЦЕЛОЕ
    ''' 0 - нормальное завершение работы
    ''' 1 - ошибочное завершение работы</returns>
    ''' <remarks></remarks>
    Public Function ConvexHull(ByVal sInDatasetName As String, ByVal sOutFName As String) As Integer

        ' Builds the convex hull of the input. The type check rejects only the one type code that
        ' is also given to Exists for the output, not every type but one.
        Dim sMsgHeader As String = StringDecoder.Decode(58603)
        Dim sProcName As String = StringDecoder.Decode(58624)
        Dim sModuleName As String = StringDecoder.Decode(2640)

        'рабочие переменные
        Dim bSuccess As Boolean
        Dim sNotification As String

        'входной набор
        Dim oInDS As DatasetHandle = Nothing

        Try

            Dim bContinue As Boolean

            'причина отказа в обработке
            Dim sReason As String

            Dim bOutDSCreation As Boolean
            Dim bLicenseMsg As Boolean

            'выходной набор
            Dim oOutDS As DatasetHandle

            sReason = String.Empty

            'ПРОВЕРКА НАЛИЧИЯ ВХОДНОГО НАБОРА ДАННЫХ
            oInDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            If oInDS Is Nothing Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(14454) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                ConvexHull = 1
                Exit Function
            End If


            'проверка типа входного набора данных
            If DatasetKind.GetDatasetType(oInDS) = StringDecoder.Decode(189) Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(58552) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                ConvexHull = 1
                Exit Function
            End If

            bOutDSCreation = False

            'ПРОВЕРКА ЛИЦЕНЗИИ
            LicenseChecker.RefreshLicense()
            ' Only a total of exactly 10 passes. Otherwise the license message is shown and the
            ' job stops.
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseMsg = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sReason = StringDecoder.Decode(55714)
                bContinue = False
            Else
                ' Unlike the other jobs there is no feature cap here. Below full license level the
                ' extension alone allows the run.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    ' sReason is filled before the branch, so it stays set even when the run goes
                    ' on. After a later tool failure, this text is what gets logged.
                    sReason = StringDecoder.Decode(55866)
                    If LicenseState.HasExtension Then
                        bContinue = True
                    Else
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If


            'проверка наличия существующего (или отсутствия) файла выходного набора данных
            If bContinue Then
                ' This runs only when the license allowed the job. An existing output is refused.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sReason = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If


            'УСТАНОВКИ ОКРУЖЕНИЯ ДЛЯ ГЕОПРОЦЕССИНГА
            bSuccess = EnvironmentSetup.InitializeEnvironment()
            ' These run even when the job has already been rejected.
            bSuccess = EnvironmentSetup.InitializeEnvironment()


            If bContinue Then
                'начало записи в лог-файл
                sNotification = StringDecoder.Decode(42845)
                GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                ' ОПРЕДЕЛИТЬ КОНВЕКТОР, ОХВАТЫВАЮЩИЙ ВХОДНОЙ ТОЧЕЧНЫЙ НАБОР ДАННЫХ
                oOutDS = GeoprocessingTools.ConvexHull(oInDS, sOutFName)

                'проверка успешности выполнения процесса
                If Not (oOutDS Is Nothing) Then

                    ' Layer first, then its dataset. Closing the dataset flushes the hull to disk.
                    oOutDS.ActiveLayer.Dispose()
                    oOutDS.Dataset.Dispose()

                    GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sInDatasetName, sOutFName, CStr(True), "", "")

                    sNotification = StringDecoder.Decode(55914)
                    GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                    sNotification = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                    'присвоение кода завершения
                    ConvexHull = 0
                    Exit Function
                End If

                ' On this path sReason may still hold the license text set above, or it may be
                ' empty.
                GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sInDatasetName, sOutFName, CStr(False), "", "")

                'вых. сообщение
                sNotification = StringDecoder.Decode(36796) + sReason
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                sNotification = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                'присвоение кода завершения
                ConvexHull = 1
                Exit Function
            End If

            'вых. сообщение
            sNotification = StringDecoder.Decode(36796) + sReason
            ' A rejection from the license or output check ends here without a run report.
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            sNotification = StringDecoder.Decode(55933)
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

            'присвоение кода завершения
            ConvexHull = 1
            Exit Function

        Catch ex As Exception
            'вых. сообщение
            sNotification = ex.Message + NativeMethods.GetLastErrorMessage()
            'запись в лог-файл и выход
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            'присвоение кода завершения
            ConvexHull = 1
            Exit Function
        Finally
            ReleaseDataset(oInDS)
        End Try


    End Function

    ''' <summary>
    ''' ПЕРЕНОС АТРИБУТИВНОЙ ИНФОРМАЦИИ ВХОДНОГО ТИПА ПОЛИЛИНИИ
    ''' (ПИКЕТИРОВКА, СТАНЦИИ И ПР.) ИЗ ВХОДНОГО В ВЫХОДНОЙ НАБОР ДАННЫХ
    ''' </summary>
    ''' <param name="sTargetDatasetName">(входной параметр)
    ''' ИМЯ ЦЕЛЕВОГО существующего набора данных - векторный слой, несущий целевые полилинии</param>
    ''' <param name="sSourceDatasetName">(входной параметр)
    ''' ИМЯ ИСХОДНОГО существующего набора данных - векторный слой, несущий исходные наборы полилиний,
    ''' обогащенные атрибутивными данными, которые передаются на целевые полилинии</param>
    ''' <param name="sOutFName">(входной параметр)
    ''' ИМЯ выходного векторного слоя</param>
    ''' <param name="dSearchDistance">(входной параметр)
    ''' Расстояние между точками, подлежащими объединению в связанные
    ''' пары и передаче информации между ними. Величина задается в единицах
    ''' измерения СК входного слоя (м).</param>
    ''' <param name="sTransferFields">(входной параметр, необязательный)
    ''' Имена передаваемых полей входного набора данных:
    ''' Например: COUNTRY;CNTRY_NAME;CAPITAL</param>
    ''' <returns>ЦЕЛОЕ
    ''' 0 - нормальное завершение работы
    ''' 1 - ошибочное завершение работы</returns>
    ''' <remarks></remarks>
    Public Function TransferPolylineAttributes(ByVal sTargetDatasetName As String, ByVal sSourceDatasetName As String, ByVal sOutFName As String,
                                               ByVal dSearchDistance As Double,
                                               Optional ByVal sTransferFields As String = "") As Integer

        ' Transfers attributes between polylines. Neither input gets a type check, only an
        ' existence check.
        Dim sMsgHeader As String = StringDecoder.Decode(58647)
        Dim sProcName As String = StringDecoder.Decode(58700)
        Dim sModuleName As String = StringDecoder.Decode(2640)

        'рабочие переменные
        Dim bSuccess As Boolean
        Dim sNotification As String

        'входные наборы
        Dim oTargetDS As DatasetHandle = Nothing
        Dim oSourceDS As DatasetHandle = Nothing

        Try

            Dim bContinue As Boolean

            'причина отказа в обработке
            Dim sReason As String

            Dim bLicenseMsg As Boolean
            Dim nSourceFeatureCount, nTargetFeatureCount As Long

            'выходной набор
            Dim oOutDS As DatasetHandle

            sReason = String.Empty

            'ПРОВЕРКА НАЛИЧИЯ ЦЕЛЕВОГО НАБОРА ДАННЫХ
            oTargetDS = DatasetHandle.OpenDataset(sTargetDatasetName, "")
            ' The target is checked first, so when both inputs are missing only the target is
            ' reported.
            If oTargetDS Is Nothing Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(58757) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                TransferPolylineAttributes = 1
                Exit Function
            End If

            'ПРОВЕРКА НАЛИЧИЯ ИСХОДНОГО НАБОРА ДАННЫХ
            oSourceDS = DatasetHandle.OpenDataset(sSourceDatasetName, "")
            If oSourceDS Is Nothing Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(58826) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                TransferPolylineAttributes = 1
                Exit Function
            End If


            'ПРОВЕРКА ЛИЦЕНЗИИ
            LicenseChecker.RefreshLicense()
            ' Only an exact total of 10 lets the transfer go on.
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseMsg = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sReason = StringDecoder.Decode(55714)
                bContinue = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'ограничение числа объектов входных наборов
                        nSourceFeatureCount = oSourceDS.ActiveLayer.GetFeatureCount(1)
                        nTargetFeatureCount = oTargetDS.ActiveLayer.GetFeatureCount(1)
                        ' Both counts are always taken, and a breach in either input rejects the
                        ' run. 100 features in each still pass.
                        If nSourceFeatureCount > 100 Or nTargetFeatureCount > 100 Then
                            sReason = StringDecoder.Decode(55755)
                            bContinue = False
                        Else
                            bContinue = True
                        End If
                    Else
                        sReason = StringDecoder.Decode(55866)
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If


            'проверка наличия существующего (или отсутствия) файла выходного набора данных
            If bContinue Then
                ' Reached only after the license allowed the run. An existing output is not
                ' overwritten.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sReason = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If


            'УСТАНОВКИ ОКРУЖЕНИЯ ДЛЯ ГЕОПРОЦЕССИНГА
            bSuccess = EnvironmentSetup.InitializeEnvironment()
            ' Environment setup runs for rejected runs too.
            bSuccess = EnvironmentSetup.InitializeEnvironment()


            If bContinue Then
                'начало записи в лог-файл
                sNotification = StringDecoder.Decode(42845)
                ' The search distance is narrowed to Single for the tool, which keeps about seven
                ' significant digits. For example, 12345.6789 arrives as about 12345.68. This is
                ' the only job here that hands sProcName and sModuleName to its tool.
                GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                'ПЕРЕНОС АТРИБУТИВНОЙ ИНФОРМАЦИИ ВХОДНОГО ТИПА ПОЛИЛИНИИ
                '(ПИКЕТИРОВКА, СТАНЦИИ И ПР.) ИЗ ВХОДНОГО В ВЫХОДНОЙ НАБОР ДАННЫХ
                oOutDS = AttributeTransferTool.TransferPolylineAttributes(oTargetDS, oSourceDS,
                                                                     sOutFName, CSng(dSearchDistance), sTransferFields,
                                                                     sProcName, sModuleName)

                'проверка успешности выполнения процесса
                If Not (oOutDS Is Nothing) Then

                    ' Dispose the layer before its dataset. Closing the dataset writes the output.
                    oOutDS.ActiveLayer.Dispose()
                    oOutDS.Dataset.Dispose()

                    ' The report names the target as input, with the source dataset name in the
                    ' last argument.
                    GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sTargetDatasetName, sOutFName, CStr(True), "", sSourceDatasetName)

                    sNotification = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                    sNotification = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                    'присвоение кода завершения
                    TransferPolylineAttributes = 0
                    Exit Function
                End If

                ' The tool returned Nothing after all checks passed, so sReason is empty.
                GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sTargetDatasetName, sOutFName, CStr(False), "", sSourceDatasetName)

                'вых. сообщение
                sNotification = StringDecoder.Decode(36796) + sReason
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                sNotification = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                'присвоение кода завершения
                TransferPolylineAttributes = 1
                Exit Function
            End If

            'вых. сообщение
            sNotification = StringDecoder.Decode(36796) + sReason
            ' A license or output rejection is logged here without a run report.
            GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            sNotification = StringDecoder.Decode(55933)
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

            'присвоение кода завершения
            TransferPolylineAttributes = 1
            Exit Function

        Catch ex As Exception
            'вых. сообщение
            sNotification = ex.Message + NativeMethods.GetLastErrorMessage()
            'запись в лог-файл и выход
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            'присвоение кода завершения
            TransferPolylineAttributes = 1
            Exit Function
        Finally
            ReleaseDataset(oSourceDS)
            ReleaseDataset(oTargetDS)
        End Try


    End Function

    ''' <summary>
    ''' ПЕРЕДАЧА АТРИБУТИВНОЙ ИНФОРМАЦИИ ОТ ПОЛИГОНОВ К ПЕРЕСЕКАЮЩИМ ИХ КОНТУРАМ ЛИНЕЙНЫХ ОБЪЕКТОВ
    ''' </summary>
    ''' <param name="sTargetDataset">(входной параметр)
    ''' ИМЯ ЦЕЛЕВОГО существующего набора данных - векторный слой с линейными объектами</param>
    ''' <param name="sSourceDataset">(входной параметр)
    ''' ИМЯ ИСТОЧНИКА существующего набора данных 
    ''' - векторный слой, несущий ПОЛИ- И МультиПОЛИГОНЫ (2D-геометрия).
    ''' </param>
    ''' <param name="sOutFName">(входной параметр)
    ''' ИМЯ выходного векторного СЛОЯ</param>
    ''' <param name="sUpdateRules">(входной параметр, необязательный)
    ''' Наименования полей приёмника с указанием используемого метода
    ''' обновления: REPLACE ИЛИ CONCATENATE.
    ''' С использованием двоеточия указываем поле источника, из
    ''' которого выполняется обновление поля приёмника.
    ''' Пары полей перечисляются через точку с запятой. Пример:
    ''' CDIFF_CUM_EFF:CDIFF_CUM_EFF REPLACE;INFLOW_S:INFLOW_S CONCATENATE</param>
    ''' <param name="sTransferFields">(входной параметр, необязательный)
    ''' Имена передаваемых полей входного набора данных:
    ''' Например: COUNTRY;CNTRY_NAME;CAPITAL</param>
    ''' <returns>ЦЕЛОЕ
    ''' 0 - нормальное завершение работы
    ''' 1 - ошибочное завершение работы</returns>
    ''' <remarks></remarks>
    Public Function TransferAttributesPolygonsToPolylines(ByVal sTargetDataset As String, ByVal sSourceDataset As String, ByVal sOutFName As String,
                                                   Optional ByVal sUpdateRules As String = "", Optional ByVal sTransferFields As String = "") As Integer

        ' Copies polygon attributes onto the polylines that cross them. Both inputs must exist and
        ' each must match its own exact type before anything else runs.
        Dim sMsgHeader As String = StringDecoder.Decode(3651)
        Dim sProcName As String = StringDecoder.Decode(58895)
        Dim sModuleName As String = StringDecoder.Decode(23756)
        Dim bContinue As Boolean

        'рабочие переменные
        Dim bSuccess As Boolean
        Dim sNotification As String

        'входные наборы
        Dim oTargetDS As DatasetHandle = Nothing
        Dim oSourceDS As DatasetHandle = Nothing

        Try

            'причина отказа в обработке
            Dim sReason As String

            Dim sTempString As String
            Dim dicUpdateRules As Dictionary(Of String, String)

            Dim bLicenseMsg As Boolean
            Dim nTargetFeatureCount, nSourceFeatureCount As Long

            'выходной набор
            Dim oOutDS As DatasetHandle

            sReason = String.Empty

            'ПРОВЕРКА НАЛИЧИЯ ЦЕЛЕВОГО НАБОРА ДАННЫХ
            oTargetDS = DatasetHandle.OpenDataset(sTargetDataset, "")
            ' The target gets both its existence and its type checked before the source is opened.
            ' A bad target therefore stops the job without touching the source.
            If oTargetDS Is Nothing Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(14454) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                TransferAttributesPolygonsToPolylines = 1
                Exit Function
            End If

            'проверка типа целевого набора данных
            If DatasetKind.GetDatasetType(oTargetDS) <> StringDecoder.Decode(773) Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(3205) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                TransferAttributesPolygonsToPolylines = 1
                Exit Function
            End If

            'ПРОВЕРКА НАЛИЧИЯ НАБОРА ДАННЫХ-ИСТОЧНИКА
            oSourceDS = DatasetHandle.OpenDataset(sSourceDataset, "")
            If oSourceDS Is Nothing Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(52039) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                TransferAttributesPolygonsToPolylines = 1
                Exit Function
            End If

            'проверка типа набора данных-источника (полигоны)
            sTempString = DatasetKind.GetDatasetType(oSourceDS)
            ' The source must be exactly the polygon type code.
            If sTempString <> StringDecoder.Decode(790) Then
                'вых. сообщение
                sNotification = StringDecoder.Decode(3588) + NativeMethods.GetLastErrorMessage()
                'запись в лог-файл и останов
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, False)

                'присвоение кода завершения
                TransferAttributesPolygonsToPolylines = 1
                Exit Function
            End If


            'Подготавливается словарь правил обновления полей приёмника
            dicUpdateRules = UpdateRuleParser.ParseUpdateRules(oTargetDS, sUpdateRules, StringDecoder.Decode(5708))


            'ПРОВЕРКА ЛИЦЕНЗИИ
            LicenseChecker.RefreshLicense()
            ' The update rules were already parsed against the target above, before this license
            ' check. An exception from parsing goes to the Catch even when the license would have
            ' rejected the run.
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseMsg = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sReason = StringDecoder.Decode(55714)
                bContinue = False
            Else
                ' Below full license level the extension is required, and both inputs are capped
                ' at 100 features.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'ограничение числа объектов входных наборов
                        nTargetFeatureCount = oTargetDS.ActiveLayer.GetFeatureCount(1)
                        nSourceFeatureCount = oSourceDS.ActiveLayer.GetFeatureCount(1)
                        ' A breach in either layer rejects the run, while 100 features in each
                        ' pass. Both counts are forced and may scan whole layers.
                        If nTargetFeatureCount > 100 Or nSourceFeatureCount > 100 Then
                            sReason = StringDecoder.Decode(55755)
                            bContinue = False
                        Else
                            bContinue = True
                        End If
                    Else
                        sReason = StringDecoder.Decode(55866)
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If


            'проверка наличия существующего (или отсутствия) файла выходного набора данных
            If bContinue Then
                ' Checked only after the license passed. An existing output fails the run.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sReason = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If


            'УСТАНОВКИ ОКРУЖЕНИЯ ДЛЯ ГЕОПРОЦЕССИНГА
            bSuccess = EnvironmentSetup.InitializeEnvironment()
            ' These run whatever the checks above decided.
            bSuccess = EnvironmentSetup.InitializeEnvironment()


            If bContinue Then
                'начало записи в лог-файл
                sNotification = StringDecoder.Decode(42845)
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                'ПЕРЕДАЧА АТРИБУТИВНОЙ ИНФОРМАЦИИ ОТ ПОЛИГОНОВ К ПЕРЕСЕКАЮЩИМ ИХ 
                'КОНТУРАМ ЛИНЕЙНЫХ ОБЪЕКТОВ
                oOutDS = GeoprocessingTools2.TransferAttributesPolygonsToPolylines(
                                                        oTargetDS, oSourceDS, sOutFName,
                                                        dicUpdateRules, sTransferFields)

                'проверка успешности выполнения процесса
                If Not (oOutDS Is Nothing) Then

                    ' Release the layer before its dataset. Closing the dataset flushes the
                    ' result.
                    oOutDS.ActiveLayer.Dispose()
                    oOutDS.Dataset.Dispose()

                    ' Unlike the polyline transfer, this report carries no source dataset name.
                    GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sTargetDataset, sOutFName, CStr(True), "", "")

                    sNotification = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                    sNotification = StringDecoder.Decode(55933)
                    GeneralConstants.WriteToLogFile(sNotification, "", False)

                    'присвоение кода завершения
                    TransferAttributesPolygonsToPolylines = 0
                    Exit Function
                End If

                ' The tool returned Nothing after every check passed, so sReason is empty here.
                GeneralConstants.WriteTransactionLogEntry(sMsgHeader, sTargetDataset, sOutFName, CStr(False), "", "")

                'вых. сообщение
                sNotification = StringDecoder.Decode(36796) + sReason
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

                sNotification = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

                'присвоение кода завершения
                TransferAttributesPolygonsToPolylines = 1
                Exit Function
            End If

            'вых. сообщение
            sNotification = StringDecoder.Decode(36796) + sReason
            ' A rejected run logs its reason without writing a run report.
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            sNotification = StringDecoder.Decode(55933)
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, "", False)

            'присвоение кода завершения
            TransferAttributesPolygonsToPolylines = 1
            Exit Function

        Catch ex As Exception
            'вых. сообщение
            sNotification = ex.Message + NativeMethods.GetLastErrorMessage()
            'запись в лог-файл и выход
            bSuccess = GeneralConstants.WriteToLogFile(sNotification, sMsgHeader, True)

            'присвоение кода завершения
            TransferAttributesPolygonsToPolylines = 1
            ' Any exception, including one from parsing the update rules, returns 1 with no run
            ' report.
            Exit Function
        Finally
            ReleaseDataset(oSourceDS)
            ReleaseDataset(oTargetDS)
        End Try


    End Function

End Class
End Namespace
