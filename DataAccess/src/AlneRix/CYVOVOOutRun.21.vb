' Five network operations on CYVOVOOutRun (shortest path, traveling salesman, OD matrix, network
' allocation and closest facilities) share one pipeline. Each reads the named network through
' NetworkStore and stops unless its type is NT_ESRIGeodatabaseLinks. It then opens the input point
' datasets and an optional barriers dataset, decides from license state and vertex count whether
' the run may go ahead, refuses to overwrite an existing output, and passes everything to a
' generator in OdMatrixSelectors or VertexSelectors. Each method returns 0 only when that
' generator hands back a dataset handle, and 1 on every other exit, including caught exceptions.
' Each Finally block passes the opened handles to ReleaseDataset.
Imports MelroDor
Imports GalneVio
Imports DataAccess

Namespace AlneRix
    Partial Public Class CYVOVOOutRun
        ''' <summary>
        ''' Validates inputs and licensing, then asks OdMatrixSelectors.generateShortestPath to
        ''' write a shortest path through the points of pointsLayerName into sOutFName. tolerance,
        ''' the barriers arguments, sortField and sortDirection (default "ASC") reach the generator
        ''' unchanged; this method does no routing itself. A non-Nothing handle from the generator
        ''' gives 0; every other outcome gives 1.
        ''' </summary>
        Function ShortestPath( _
                    ByVal sNetworkName As String, _
                    ByVal pointsLayerName As String, _
                    ByVal sOutFName As String, _
                    ByVal tolerance As Double, _
                    Optional ByVal barriersLayerName As String = "", _
                    Optional ByVal barriersDirectionField As String = "", _
                    Optional ByVal sortField As String = "", _
                    Optional ByVal sortDirection As String = "ASC" _
            ) As Integer

            ' Built with Const from gsEXEName, so it is fixed at compile time and names this
            ' method at the start of every log prefix below.
            Const csFunction As String = gsEXEName + ".CYVOVOOutRun.ShortestPath"
            ' Comma-separated captions for the positional arguments, placed in each log prefix so
            ' an entry shows which inputs the call takes.
            Const csParams As String = gcsNetworkName + gcsCommaDelim + _
                                       gcsMpointLayerName + gcsCommaDelim + _
                                       gcsPathFNCAP + gcsCommaDelim + _
                                       gcsNetworkTolerance

            ' The prefix is built before the Try so the Catch block can still pass it to
            ' WriteToLogFile when an exception is thrown early.
            Dim sLogMsg As String = csFunction + gcsTabDelim + csParams + gcsTabDelim
            Dim sCapFN As String = gcsPathFNCAP
            Dim sSeparator As String = StringDecoder.Decode(2640)

            Dim bAddPointIDs As Boolean = False
            Dim bAddLinkIDs As Boolean = False
            ' Handles start as Nothing and are declared outside the Try so the Finally block can
            ' see them, whether the method leaves normally, by an early Return, or through the
            ' Catch.
            Dim pointsDataset As DatasetHandle = Nothing
            Dim barriersDataset As DatasetHandle = Nothing

            Try

                ' The network is read before any dataset is opened, so an unsupported network
                ' returns 1 without touching the point or barrier layers.
                Dim theNetwork As Network
                'Read the network
                theNetwork = NetworkStore.ReadNetwork(sNetworkName)

                'Test it to see if it is supported
                If theNetwork.Params.NetworkType <> NetworkType.NT_ESRIGeodatabaseLinks Then
                    ' Only NT_ESRIGeodatabaseLinks networks go on. The StringDecoder text is
                    ' followed by NativeMethods.GetLastErrorMessage, the same suffix every error
                    ' message in this method uses.
                    Dim sErrMsg As String = StringDecoder.Decode(70586) + NativeMethods.GetLastErrorMessage()

                    ' Input-validation errors pass False as the third argument, while the start,
                    ' outcome and exception messages further down pass True.
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    ' Returning inside the Try still runs Finally. No dataset is open yet, so both
                    ' ReleaseDataset calls there receive Nothing.
                    Return 1
                End If

                'Read the points dataset
                pointsDataset = DatasetHandle.OpenDataset(pointsLayerName, "")
                ' Nothing means OpenDataset could not open pointsLayerName and gives the
                ' gcsCantFindLayer message. A dataset that opens but whose type is not
                ' DET_FeatureDataset is rejected in the next branch with gcsNotDESource instead.
                If pointsDataset Is Nothing Then
                    Dim sErrMsg As String = gcsMpointLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                ElseIf DatasetKind.GetDatasetType(pointsDataset) <> enumDEDtype.DET_FeatureDataset Then
                    Dim sErrMsg As String = gcsMpointLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    ' An opened but wrongly typed points dataset is still released by the Finally
                    ' block after this Return.
                    Return 1
                End If

                'Read the barriers dataset
                ' Barriers are optional. An empty name leaves barriersDataset as Nothing, and it
                ' is passed on that way. A named layer that cannot be opened is an error, not
                ' ignored.
                If barriersLayerName <> "" Then
                    ' The barriers dataset is opened only after the points dataset passed both
                    ' checks, so a failure here leaves both handles for Finally to release.
                    barriersDataset = DatasetHandle.OpenDataset(barriersLayerName, "")
                    If barriersDataset Is Nothing Then
                        Dim sErrMsg As String = gcsBarriersLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                        Return 1
                    ElseIf DatasetKind.GetDatasetType(barriersDataset) <> enumDEDtype.DET_FeatureDataset Then
                        Dim sErrMsg As String = gcsBarriersLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                        Return 1
                    End If
                End If

                'Test for valid conditions - provide an explanation if not so that we'll set bCanDo to false
                Dim sWhyCantDo As String = String.Empty

                ' RefreshLicense runs before any of the checks below read LookupTables or
                ' LicenseState.
                LicenseChecker.RefreshLicense()

                ' bCanDo and sWhyCantDo change together. Every branch that sets bCanDo to False
                ' also puts a reason into sWhyCantDo, and that reason is appended to the failure
                ' message at the end.
                Dim bCanDo As Boolean

                ' The weighted sum must equal exactly 10, with CountBuffer(5) counted twice.
                ' Counts of 3, 2 and 2 give 6+2+2 = 10 and pass. Counts of 4, 1 and 1 also give
                ' 10. Counts of 4, 1 and 0 give 9 and fail, so only the total decides this branch.
                If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then 'i.e. EPER inputs and GPS
                    ' The operation name "Shortest path" is passed so the license report can name
                    ' it. bCanDo is cleared whatever the call returns.
                    Dim bEvalAllocated As Boolean = LicenseChecker.ReportLicenseProblem("Shortest path")
                    sWhyCantDo = gcsAllErrID
                    bCanDo = False
                ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The vertex count is read only on this limited-license path. A network of
                        ' exactly 100 vertices passes; 101 fails with gcsLargeNetwork.
                        Dim lNumVertices As Long = theNetwork.Vertices.Count()
                        'Not a large network
                        If lNumVertices <= 100 Then
                            bCanDo = True
                        Else 'Large network
                            sWhyCantDo = gcsLargeNetwork
                            bCanDo = False
                        End If
                    Else
                        ' A limited license without the extension fails here without any size
                        ' check, using a StringDecoder reason text.
                        sWhyCantDo = StringDecoder.Decode(55866)
                        bCanDo = False
                    End If
                Else
                    bCanDo = True
                End If

                ' Environment setup runs on every path that reaches this point, even when bCanDo
                ' is already False. Its result does not change bCanDo.
                Dim bIsValid As Boolean = EnvironmentSetup.InitializeEnvironment()
                bIsValid = EnvironmentSetup.InitializeEnvironment()

                'Output fname must not already exist
                If True = bCanDo Then
                    ' The existence test runs only if licensing allowed the run. This keeps a
                    ' licensing reason in sWhyCantDo rather than replacing it with the
                    ' output-exists text, and it keeps an existing sOutFName from being
                    ' overwritten.
                    If True = DatasetHandle.OutputExists(sOutFName) Then
                        sWhyCantDo = StringDecoder.Decode(55887)
                        bCanDo = False
                    Else
                        bCanDo = True
                    End If
                End If

                If True = bCanDo Then
                    ' The start message is logged just before the generator runs. retval is not
                    ' consulted, so a failed log write does not stop the run.
                    Dim retval As Boolean = GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sLogMsg, True)

                    'Now create the out tables
                    Dim outPathMD As DatasetHandle = OdMatrixSelectors.generateShortestPath(theNetwork, sOutFName, pointsDataset, tolerance, _
                                                           barriersDataset, barriersDirectionField, sortField, sortDirection)
                    ' A Nothing handle is the generator's only failure signal here. bCanDo was
                    ' True to get this far, so sWhyCantDo is still empty and the failure message
                    ' below carries only the StringDecoder text.
                    If Not outPathMD Is Nothing Then
                        ' The method keeps no reference to the generated output. It disposes the
                        ' active layer first and then the dataset before reporting success.
                        outPathMD.ActiveLayer.Dispose()
                        outPathMD.Dataset.Dispose()
                        'Performed successfully
                        GeneralConstants.WriteTransactionLogEntry(sLogMsg, sNetworkName, sOutFName, CStr(True), "", "")
                        ' The transaction entry written just above records the network name,
                        ' sOutFName and CStr(True), which is the text "True". The failure branch
                        ' writes "False" in the same slot.
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sLogMsg, True)
                        ' A closing line with an empty prefix and False ends every outcome that
                        ' got past the input checks, whether success or failure.
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0

                    Else
                        'Error message: Shortest path unsuccessful
                        GeneralConstants.WriteTransactionLogEntry(sLogMsg, sNetworkName, sOutFName, CStr(False), "", "")
                        ' The generator-failure branch writes a transaction entry with "False"
                        ' before logging, unlike the licensing or output-exists refusal below,
                        ' which writes none.
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) + sWhyCantDo, sLogMsg, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 1
                    End If
                Else
                    'Failure - prompt and log
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) + sWhyCantDo, sLogMsg, True)
                    ' sWhyCantDo here holds the license, size or output-exists reason set above,
                    ' appended after the failure text on the previous line.
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

            Catch excError As System.Exception
                ' NativeMethods.GetLastErrorMessage is appended to the exception message, as in every
                ' other error prompt in this method.
                GeneralConstants.WriteToLogFile(excError.Message + NativeMethods.GetLastErrorMessage(), sLogMsg, True)
                ' Exceptions from reading the network, opening datasets or the generator all end
                ' here with 1, and no transaction entry is written for them.
                Return 1
            Finally
                ' ReleaseDataset is called for both handles on every exit. barriersDataset is
                ' Nothing when no barriers layer was named or when the method left before opening
                ' one.
                ReleaseDataset(pointsDataset)
                ReleaseDataset(barriersDataset)
            End Try


        End Function ' ShortestPath

        ''' <summary>
        ''' Runs the same validation and licensing sequence as ShortestPath, but with separate
        ''' origin and destination point layers. It then calls
        ''' OdMatrixSelectors.generateTravelingSalesman, passing bStraightLine (default False) and
        ''' bReturnToOrigin (default True) through unchanged. The start message is logged after the
        ''' generator returns rather than before. The result is 0 for a non-Nothing handle and 1
        ''' otherwise.
        ''' </summary>
        Function TravelingSalesman( _
                    ByVal sNetworkName As String, _
                    ByVal originLayerName As String, _
                    ByVal destinationsLayerName As String, _
                    ByVal sOutFName As String, _
                    ByVal tolerance As Double, _
                    Optional ByVal barriersLayerName As String = "", _
                    Optional ByVal barriersDirectionField As String = "", _
                    Optional ByVal bStraightLine As Boolean = False, _
                    Optional ByVal bReturnToOrigin As Boolean = True _
            ) As Integer

            Const csFunction As String = gsEXEName + ".CYVOVOOutRun.TravelingSalesman"
            ' Five captions are listed, one for each required argument, including both point
            ' layers.
            Const csParams As String = gcsNetworkName + gcsCommaDelim + _
                                       gcsOriginSLayerName + gcsCommaDelim + _
                                       gcsDestinSLayerName + gcsCommaDelim + _
                                       gcsTSPFNCAP + gcsCommaDelim + _
                                       gcsNetworkTolerance

            Dim sLogMsg As String = csFunction + gcsTabDelim + csParams + gcsTabDelim
            Dim sCapFN As String = gcsTSPFNCAP
            Dim sSeparator As String = StringDecoder.Decode(2640)

            Dim bAddPointIDs As Boolean = False
            Dim bAddLinkIDs As Boolean = False
            ' Three handles are declared outside the Try, and Finally releases all three in
            ' declaration order.
            Dim originsDataset As DatasetHandle = Nothing
            Dim destinationsDataset As DatasetHandle = Nothing
            Dim barriersDataset As DatasetHandle = Nothing

            Try

                Dim theNetwork As Network
                'Read the network
                theNetwork = NetworkStore.ReadNetwork(sNetworkName)

                'Test it to see if it is supported
                If theNetwork.Params.NetworkType <> NetworkType.NT_ESRIGeodatabaseLinks Then
                    ' Only NT_ESRIGeodatabaseLinks networks continue. This runs before either
                    ' point layer is opened.
                    Dim sErrMsg As String = StringDecoder.Decode(70586) + NativeMethods.GetLastErrorMessage()

                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                'read the origins dataset
                originsDataset = DatasetHandle.OpenDataset(originLayerName, "")
                ' Origins are opened and checked before destinations. If destinations then fail,
                ' the opened origins handle is still released by Finally.
                If originsDataset Is Nothing Then
                    Dim sErrMsg As String = gcsOriginSLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                ElseIf DatasetKind.GetDatasetType(originsDataset) <> enumDEDtype.DET_FeatureDataset Then
                    Dim sErrMsg As String = gcsOriginSLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If


                'read the destinations dataset
                destinationsDataset = DatasetHandle.OpenDataset(destinationsLayerName, "")
                ' A destinations layer that cannot be opened gives gcsCantFindLayer. One that
                ' opens with a type other than DET_FeatureDataset gives gcsNotDESource.
                If destinationsDataset Is Nothing Then
                    Dim sErrMsg As String = gcsDestinSLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                ElseIf DatasetKind.GetDatasetType(destinationsDataset) <> enumDEDtype.DET_FeatureDataset Then
                    Dim sErrMsg As String = gcsDestinSLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                'Read the barriers dataset
                ' The barriers layer is optional. An empty name passes Nothing on, while a named
                ' layer that cannot be opened returns 1.
                If barriersLayerName <> "" Then
                    ' A named barriers layer must open and be a DET_FeatureDataset. Otherwise the
                    ' method returns 1 with both point datasets already open, to be released in
                    ' Finally.
                    barriersDataset = DatasetHandle.OpenDataset(barriersLayerName, "")
                    If barriersDataset Is Nothing Then
                        Dim sErrMsg As String = gcsBarriersLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                        Return 1
                    ElseIf DatasetKind.GetDatasetType(barriersDataset) <> enumDEDtype.DET_FeatureDataset Then
                        Dim sErrMsg As String = gcsBarriersLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                        Return 1
                    End If
                End If

                'Test for valid conditions - provide an explanation if not so that we'll set bCanDo to false
                Dim sWhyCantDo As String = String.Empty

                ' The license is refreshed only after all input datasets have passed their checks,
                ' so input errors are reported regardless of license state.
                LicenseChecker.RefreshLicense()

                Dim bCanDo As Boolean

                ' Same exact-total test as in ShortestPath. For example, counts of 5, 0 and 0 give
                ' 2*5 = 10 and pass, while 2, 3 and 2 give 4+3+2 = 9 and fail.
                If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then 'i.e. EPER inputs and GPS
                    ' The operation name passed to the license report is "Traveling salesman".
                    Dim bEvalAllocated As Boolean = LicenseChecker.ReportLicenseProblem("Traveling salesman")
                    sWhyCantDo = gcsAllErrID
                    bCanDo = False
                ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Limited license with the extension: networks of 100 vertices or fewer
                        ' run, larger ones are refused with gcsLargeNetwork.
                        Dim lNumVertices As Long = theNetwork.Vertices.Count()
                        'Not a large network
                        If lNumVertices <= 100 Then
                            bCanDo = True
                        Else 'Large network
                            sWhyCantDo = gcsLargeNetwork
                            bCanDo = False
                        End If
                    Else
                        sWhyCantDo = StringDecoder.Decode(55866)
                        bCanDo = False
                    End If
                Else
                    bCanDo = True
                End If

                ' Runs whether or not bCanDo is True. Its result is not part of the decision
                ' below.
                Dim bIsValid As Boolean = EnvironmentSetup.InitializeEnvironment()
                bIsValid = EnvironmentSetup.InitializeEnvironment()

                'Output fname must not already exist
                If True = bCanDo Then
                    ' Only sOutFName is tested. An existing output clears bCanDo and replaces the
                    ' empty reason with the StringDecoder text.
                    If True = DatasetHandle.OutputExists(sOutFName) Then
                        sWhyCantDo = StringDecoder.Decode(55887)
                        bCanDo = False
                    Else
                        bCanDo = True
                    End If
                End If

                If True = bCanDo Then
                    'Now create the out tables
                    Dim outPathMD As DatasetHandle = OdMatrixSelectors.generateTravelingSalesman(theNetwork, originsDataset, destinationsDataset, sOutFName, _
                                                               tolerance, barriersDataset, barriersDirectionField, bStraightLine, bReturnToOrigin)

                    ' Logged only after generateTravelingSalesman returns, so when the generator
                    ' throws, the start message is never written and the Catch logs the exception
                    ' instead.
                    Dim retval As Boolean = GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sLogMsg, True)
                    ' A non-Nothing handle is success. Its layer is disposed before its dataset,
                    ' the transaction entry records "True", and 0 is returned.
                    If Not outPathMD Is Nothing Then
                        outPathMD.ActiveLayer.Dispose()
                        outPathMD.Dataset.Dispose()
                        'Performed successfully
                        GeneralConstants.WriteTransactionLogEntry(sLogMsg, sNetworkName, sOutFName, CStr(True), "", "")
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sLogMsg, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    Else
                        'Error message: Traveling salesman unsuccessful
                        GeneralConstants.WriteTransactionLogEntry(sLogMsg, sNetworkName, sOutFName, CStr(False), "", "")
                        ' sWhyCantDo is empty here because bCanDo was True, so only the failure
                        ' text is logged.
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) + sWhyCantDo, sLogMsg, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 1
                    End If
                Else
                    'Failure - prompt and log
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) + sWhyCantDo, sLogMsg, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

            Catch excError As System.Exception
                ' Exceptions from any step, including the generator, are logged with the native
                ' last-error text appended and mapped to 1.
                GeneralConstants.WriteToLogFile(excError.Message + NativeMethods.GetLastErrorMessage(), sLogMsg, True)
                Return 1
            Finally
                ' All three handles are released on every exit, including the early Returns in the
                ' input checks.
                ReleaseDataset(originsDataset)
                ReleaseDataset(destinationsDataset)
                ReleaseDataset(barriersDataset)
            End Try

        End Function ' TravelingSalesman

        ''' <summary>
        ''' Computes an origin-destination matrix between the two point layers through
        ''' OdMatrixSelectors.generateODMatrix. It uses the same network, dataset, license and
        ''' output checks as the methods above. bStraightLine and dCutOff are passed on; dCutOff
        ''' defaults to 10 ^ 9 and is forced positive before the Try. The result is 0 for a
        ''' non-Nothing handle from the generator and 1 otherwise.
        ''' </summary>
        Function ODMatrix( _
                    ByVal sNetworkName As String, _
                    ByVal originPointLayerName As String, _
                    ByVal destinationPointLayerName As String, _
                    ByVal sOutFName As String, _
                    ByVal tolerance As Double, _
                    Optional ByVal barriersLayerName As String = "", _
                    Optional ByVal barriersDirectionField As String = "", _
                    Optional ByVal bStraightLine As Boolean = False, _
                    Optional ByVal dCutOff As Double = 10 ^ 9 _
            ) As Integer

            Const csFunction As String = gsEXEName + ".CYVOVOOutRun.ODMatrix"
            Const csParams As String = gcsNetworkName + gcsCommaDelim + _
                                       gcsOriginMLayerName + gcsCommaDelim + _
                                       gcsDestinMLayerName + gcsCommaDelim + _
                                       gcsODFNCAP + gcsCommaDelim + _
                                       gcsNetworkTolerance

            ' The log prefix combines the method name and the five argument captions, separated by
            ' tabs.
            Dim sLogMsg As String = csFunction + gcsTabDelim + csParams + gcsTabDelim
            Dim sCapFN As String = gcsODFNCAP
            Dim sSeparator As String = StringDecoder.Decode(2640)
            Dim bProgress As Boolean = SettingsAccess.Settings.useProgress
            Dim progressor As clsProgressor = Nothing

            ' A zero or negative cut-off, such as -5, is replaced by 10 ^ 9 = 1,000,000,000, the
            ' same value as the default. The generator therefore always receives a positive
            ' cut-off, and a positive value like 2500 passes unchanged.
            If dCutOff <= 0 Then
                dCutOff = 10 ^ 9

            End If

            Dim bAddPointIDs As Boolean = False
            Dim bAddLinkIDs As Boolean = False
            ' Handles are declared outside the Try so Finally can release them after an early
            ' Return.
            Dim originsDataset As DatasetHandle = Nothing
            Dim destinationsDataset As DatasetHandle = Nothing
            Dim barriersDataset As DatasetHandle = Nothing

            Try
                Dim theNetwork As Network
                'Read the network
                theNetwork = NetworkStore.ReadNetwork(sNetworkName)

                'Test it to see if it is supported
                If theNetwork.Params.NetworkType <> NetworkType.NT_ESRIGeodatabaseLinks Then
                    ' Only NT_ESRIGeodatabaseLinks networks go on. The type is tested before
                    ' either point layer is opened.
                    Dim sErrMsg As String = StringDecoder.Decode(70586) + NativeMethods.GetLastErrorMessage()

                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                'Read the origins dataset
                originsDataset = DatasetHandle.OpenDataset(originPointLayerName, "")
                ' The origin layer must open and be DET_FeatureDataset. The two failure cases give
                ' different captions, gcsCantFindLayer and gcsNotDESource.
                If originsDataset Is Nothing Then
                    Dim sErrMsg As String = gcsOriginMLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                ElseIf DatasetKind.GetDatasetType(originsDataset) <> enumDEDtype.DET_FeatureDataset Then
                    Dim sErrMsg As String = gcsOriginMLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                'Read the destinations dataset
                destinationsDataset = DatasetHandle.OpenDataset(destinationPointLayerName, "")
                ' Destination checks mirror the origin checks. Either failure returns 1 with
                ' origins left for Finally to release.
                If destinationsDataset Is Nothing Then
                    Dim sErrMsg As String = gcsDestinMLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                ElseIf DatasetKind.GetDatasetType(destinationsDataset) <> enumDEDtype.DET_FeatureDataset Then
                    Dim sErrMsg As String = gcsDestinMLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                'Read the barriers dataset
                ' Barriers are optional. An empty name passes Nothing; a named layer that cannot
                ' be opened returns 1.
                If barriersLayerName <> "" Then
                    ' Barriers are opened last. A failure here returns 1 with both point datasets
                    ' open, and all three are released in Finally.
                    barriersDataset = DatasetHandle.OpenDataset(barriersLayerName, "")
                    If barriersDataset Is Nothing Then
                        Dim sErrMsg As String = gcsBarriersLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                        Return 1
                    ElseIf DatasetKind.GetDatasetType(barriersDataset) <> enumDEDtype.DET_FeatureDataset Then
                        Dim sErrMsg As String = gcsBarriersLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                        Return 1
                    End If
                End If

                'Test for valid conditions - provide an explanation if not so that we'll set bCanDo to false
                Dim sWhyCantDo As String = String.Empty

                LicenseChecker.RefreshLicense()

                Dim bCanDo As Boolean

                ' The run needs the weighted total of exactly 10. For example, counts of 4, 1 and
                ' 1 give 8+1+1 = 10 and pass, while 4, 2 and 1 give 11 and fail.
                If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then 'i.e. EPER inputs and GPS
                    ' The report names "OD Matrix generation" as the refused operation.
                    Dim bEvalAllocated As Boolean = LicenseChecker.ReportLicenseProblem("OD Matrix generation")
                    sWhyCantDo = gcsAllErrID
                    bCanDo = False
                ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The vertex count decides only when the license level is not full but the
                        ' extension is present. The limit of 100 is inclusive.
                        Dim lNumVertices As Long = theNetwork.Vertices.Count()
                        'Not a large network
                        If lNumVertices <= 100 Then
                            bCanDo = True
                        Else 'Large network
                            sWhyCantDo = gcsLargeNetwork
                            bCanDo = False
                        End If
                    Else
                        ' Limited license without the extension is refused outright, whatever the
                        ' network size.
                        sWhyCantDo = StringDecoder.Decode(55866)
                        bCanDo = False
                    End If
                Else
                    bCanDo = True
                End If

                Dim bIsValid As Boolean = EnvironmentSetup.InitializeEnvironment()
                bIsValid = EnvironmentSetup.InitializeEnvironment()

                'Output fname must not already exist
                If True = bCanDo Then
                    ' Skipped when bCanDo is already False, so the first reason found stays in
                    ' sWhyCantDo.
                    If True = DatasetHandle.OutputExists(sOutFName) Then
                        sWhyCantDo = StringDecoder.Decode(55887)
                        bCanDo = False
                    Else
                        bCanDo = True
                    End If
                End If

                If True = bCanDo Then
                    ' The start message goes out before generateODMatrix is called.
                    Dim retval As Boolean = GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sLogMsg, True)

                    'Now create the out tables
                    Dim outPathMD As DatasetHandle = OdMatrixSelectors.generateODMatrix(theNetwork, originsDataset, destinationsDataset, sOutFName, tolerance, _
                                           barriersDataset, barriersDirectionField, bStraightLine, dCutOff)

                    ' The handle is disposed layer first, then dataset. The transaction entry
                    ' records the network name and output name with "True".
                    If Not outPathMD Is Nothing Then
                        'Dispose
                        outPathMD.ActiveLayer.Dispose()
                        outPathMD.Dataset.Dispose()
                        'Performed successfully
                        GeneralConstants.WriteTransactionLogEntry(sLogMsg, sNetworkName, sOutFName, CStr(True), "", "")
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sLogMsg, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    Else
                        'Error message: travel unsuccessful
                        GeneralConstants.WriteTransactionLogEntry(sLogMsg, sNetworkName, sOutFName, CStr(False), "", "")
                        ' No reason was set on the path that reached the generator, so only the
                        ' failure text is logged.
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) + sWhyCantDo, sLogMsg, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 1
                    End If
                Else
                    'Failure - prompt and log
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) + sWhyCantDo, sLogMsg, True)
                    ' A license or output refusal logs the reason and closing line but writes no
                    ' transaction entry, unlike a generator failure.
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

            Catch excError As System.Exception
                ' Any exception is logged with NativeMethods.GetLastErrorMessage appended and
                ' returns 1.
                GeneralConstants.WriteToLogFile(excError.Message + NativeMethods.GetLastErrorMessage(), sLogMsg, True)
                Return 1
            Finally
                ' All three handles go to ReleaseDataset on every exit, some of them possibly
                ' still Nothing.
                ReleaseDataset(originsDataset)
                ReleaseDataset(destinationsDataset)
                ReleaseDataset(barriersDataset)
            End Try
        End Function ' ODMatrix

        ''' <summary>
        ''' Allocates customers to facilities over the network through
        ''' VertexSelectors.generateNetworkAllocationLinks, writing two outputs, sOutLinkFN and
        ''' sOutFacilitiesFN. The facilities dataset is passed as the destinations and the customers
        ''' dataset as the origins. iNumFacilities, dNetTol, the optional name and type fields and
        ''' dCutOff are passed on. The result is 0 when a handle comes back and 1 otherwise.
        ''' </summary>
        Function AllocateBasedOnNetwork( _
                    ByVal sNetworkName As String, _
                    ByVal sFacilitiesDatasetName As String, _
                    ByVal sCustomersDatasetName As String, _
                    ByVal sOutLinkFN As String, _
                    ByVal sOutFacilitiesFN As String, _
                    ByVal iNumFacilities As Integer, _
                    ByVal dNetTol As Double, _
                    Optional ByVal barriersLayerName As String = "", _
                    Optional ByVal barriersDirectionField As String = "", _
                    Optional ByVal sFacNameField As String = "", _
                    Optional ByVal sFacTypeField As String = "", _
                    Optional ByVal sCustNameField As String = "", _
                    Optional ByVal dCutOff As Double = 10 ^ 9 _
               ) As Integer

            Const csFunction As String = gsEXEName + ".CYVOVOOutRun.AllocateBasedOnNetwork"
            ' Seven captions cover the required arguments, including both output names and the
            ' facility count.
            Const csParams As String = gcsNetworkName + gcsCommaDelim + _
                                       gcsFacilitiesLayerName + gcsCommaDelim + _
                                       gcsCustomersLayerName + gcsCommaDelim + _
                                       gcsOutNetworkAllocLinkFNCAP + gcsCommaDelim + _
                                       gcsOutNetworkAllocFacFNCAP + gcsCommaDelim + _
                                       gcsMaxNumFacilities + gcsCommaDelim + _
                                       gcsNetworkTolerance

            ' The tab-delimited prefix is built before the Try so the Catch can use it.
            Dim sLogMsg As String = csFunction + gcsTabDelim + csParams + gcsTabDelim
            Dim sCapFN As String = gcsOutNetworkAllocLinkFNCAP
            Dim sSeparator As String = StringDecoder.Decode(2640)
            ' Destinations hold the facilities and origins hold the customers; Finally releases
            ' them in that order.
            Dim destinationsDataset As DatasetHandle = Nothing
            Dim originsDataset As DatasetHandle = Nothing
            Dim barriersDataset As DatasetHandle = Nothing

            Try

                Dim theNetwork As Network
                'Read the network
                theNetwork = NetworkStore.ReadNetwork(sNetworkName)

                'Test it to see if it is supported
                If theNetwork.Params.NetworkType <> NetworkType.NT_ESRIGeodatabaseLinks Then
                    ' The network type is tested before anything else in the Try, including the
                    ' cut-off normalization below.
                    Dim sErrMsg As String = StringDecoder.Decode(70586) + NativeMethods.GetLastErrorMessage()

                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                ' Unlike ODMatrix and ClosestFacilities, the cut-off is normalized inside the Try
                ' after the network check. A value of 0 or below becomes 10 ^ 9 = 1,000,000,000.
                If dCutOff <= 0 Then
                    dCutOff = 10 ^ 9
                End If

                'Read the Facilities (destinations) dataset
                destinationsDataset = DatasetHandle.OpenDataset(sFacilitiesDatasetName, "")
                ' Facilities are checked only for Nothing. The DET_FeatureDataset test applied to
                ' barriers is not applied here, and the error caption is gcsFacilitiesNL.
                If destinationsDataset Is Nothing Then
                    Dim sErrMsg As String = gcsFacilitiesNL + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                'Read the Customers (origins) dataset
                originsDataset = DatasetHandle.OpenDataset(sCustomersDatasetName, "")
                ' Customers likewise get only the Nothing check, with gsCustomersNL in the
                ' message. If facilities opened first, that handle is still released by Finally.
                If originsDataset Is Nothing Then
                    Dim sErrMsg As String = gsCustomersNL + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                'Read the barriers dataset
                ' Barriers are optional. An empty name passes Nothing; a named layer that cannot
                ' be opened or is not a feature dataset returns 1.
                If barriersLayerName <> "" Then
                    ' Barriers are optional. A named layer must both open and be a
                    ' DET_FeatureDataset, or the method returns 1.
                    barriersDataset = DatasetHandle.OpenDataset(barriersLayerName, "")
                    If barriersDataset Is Nothing Then
                        Dim sErrMsg As String = gcsBarriersLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                        Return 1
                    ElseIf DatasetKind.GetDatasetType(barriersDataset) <> enumDEDtype.DET_FeatureDataset Then
                        Dim sErrMsg As String = gcsBarriersLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                        Return 1
                    End If
                End If

                'Test for valid conditions - provide an explanation if not so that we'll set bCanDo to false
                Dim sWhyCantDo As String = String.Empty

                ' RefreshLicense runs after all inputs have been opened and checked.
                LicenseChecker.RefreshLicense()

                Dim bCanDo As Boolean

                ' The same exact-total condition as the other methods, with CountBuffer(5)
                ' weighted by 2. A total of 10 passes and any other total fails.
                If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                    ' The refused operation is reported as "Allocate network".
                    Dim bEvalAllocated As Boolean = LicenseChecker.ReportLicenseProblem("Allocate network")
                    sWhyCantDo = gcsAllErrID
                    bCanDo = False
                ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Without a full license, only networks of 100 vertices or fewer are
                        ' allowed, and only when HasExtension is True.
                        Dim lNumVertices As Long = theNetwork.Vertices.Count()
                        'Not a large network
                        If lNumVertices <= 100 Then
                            bCanDo = True
                        Else 'Large network
                            sWhyCantDo = gcsLargeNetwork
                            bCanDo = False
                        End If
                    Else
                        sWhyCantDo = StringDecoder.Decode(55866)
                        bCanDo = False
                    End If
                Else
                    bCanDo = True
                End If

                Dim bIsValid As Boolean = EnvironmentSetup.InitializeEnvironment()
                bIsValid = EnvironmentSetup.InitializeEnvironment()

                'Output fnames must not already exist
                If True = bCanDo Then
                    ' Both outputs must be absent. If the links output is missing but the
                    ' facilities output exists, the Or still yields True and the run is refused
                    ' with the same reason text. Or evaluates both OutputExists calls.
                    Dim bLinksExist As Boolean = DatasetHandle.OutputExists(sOutLinkFN)
                    If bLinksExist Or DatasetHandle.OutputExists(sOutFacilitiesFN) Then
                        sWhyCantDo = StringDecoder.Decode(55887)
                        bCanDo = False
                    Else
                        bCanDo = True
                    End If
                End If


                If True = bCanDo Then
                    ' The start message is written before the allocation generator runs. Its
                    ' result is not checked.
                    Dim retval As Boolean = GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sLogMsg, True)

                    'Now create the out tables

                    Dim outNetMD As DatasetHandle = VertexSelectors.generateNetworkAllocationLinks(theNetwork, destinationsDataset, originsDataset, sOutLinkFN, _
                                                                                           sOutFacilitiesFN, iNumFacilities, dNetTol, barriersDataset, barriersDirectionField, _
                                                                                           sFacNameField, sFacTypeField, sCustNameField, dCutOff)
                    ' Success is a non-Nothing handle from the generator. After disposal, the
                    ' transaction entry records the facilities dataset name, the link output name,
                    ' "True" and the customers dataset name instead of the network name.
                    If Not outNetMD Is Nothing Then
                        outNetMD.ActiveLayer.Dispose()
                        outNetMD.Dataset.Dispose()
                        'Performed successfully
                        GeneralConstants.WriteTransactionLogEntry(sLogMsg, sFacilitiesDatasetName, sOutLinkFN, CStr(True), "", sCustomersDatasetName)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sLogMsg, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    Else
                        'Error message: allocate unsuccessful
                        GeneralConstants.WriteTransactionLogEntry(sLogMsg, sFacilitiesDatasetName, sOutLinkFN, CStr(False), "", sCustomersDatasetName)
                        ' sWhyCantDo is empty on this branch, so only the failure text and closing
                        ' line are logged after the "False" transaction entry.
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) + sWhyCantDo, sLogMsg, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 1
                    End If
                Else
                    'Failure - prompt and log
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) + sWhyCantDo, sLogMsg, True)
                    ' This refusal path writes no transaction entry.
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

            Catch excError As System.Exception
                ' Exceptions, including any from the generator, return 1 after logging the message
                ' with the native error text.
                GeneralConstants.WriteToLogFile(excError.Message + NativeMethods.GetLastErrorMessage(), sLogMsg, True)
                Return 1
            Finally
                ' Release order follows declaration: facilities, customers, barriers.
                ReleaseDataset(destinationsDataset)
                ReleaseDataset(originsDataset)
                ReleaseDataset(barriersDataset)
            End Try
        End Function ' AllocateBasedOnNetwork

        ''' <summary>
        ''' Finds the closest facilities between origin and destination point layers through
        ''' OdMatrixSelectors.generateLocationAllocation. The facilities count and travelToCustomer
        ''' are required, and bStraightLine, barriers and dCutOff are optional. Validation,
        ''' licensing, output and logging steps match ODMatrix, with the cut-off forced positive
        ''' before the Try. The result is 0 for a non-Nothing handle and 1 otherwise.
        ''' </summary>
        Function ClosestFacilities( _
                    ByVal sNetworkName As String, _
                    ByVal originPointLayerName As String, _
                    ByVal destinationPointLayerName As String, _
                    ByVal sOutFName As String, _
                    ByVal tolerance As Double, _
                    ByVal facilities As Integer, _
                    ByVal travelToCustomer As Boolean, _
                    Optional ByVal barriersLayerName As String = "", _
                    Optional ByVal barriersDirectionField As String = "", _
                    Optional ByVal bStraightLine As Boolean = False, _
                    Optional ByVal dCutOff As Double = 10 ^ 9 _
            ) As Integer

            Const csFunction As String = gsEXEName + ".CYVOVOOutRun.ClosestFacilities"
            ' Six captions are listed; the last covers the facilities count.
            Const csParams As String = gcsNetworkName + gcsCommaDelim + _
                                       gcsOriginSLayerName + gcsCommaDelim + _
                                       gcsDestinSLayerName + gcsCommaDelim + _
                                       gcsClosestFacFNCAP + gcsCommaDelim + _
                                       gcsNetworkTolerance + gcsCommaDelim + _
                                       gcsNumFacilitiesd

            Dim sLogMsg As String = csFunction + gcsTabDelim + csParams + gcsTabDelim
            Dim sCapFN As String = gcsClosestFacFNCAP
            Dim sSeparator As String = StringDecoder.Decode(2640)
            Dim bProgress As Boolean = SettingsAccess.Settings.useProgress
            Dim progressor As clsProgressor = Nothing

            ' A non-positive cut-off such as 0 becomes 10 ^ 9 = 1,000,000,000, matching the
            ' default, before any dataset is opened.
            If dCutOff <= 0 Then
                dCutOff = 10 ^ 9

            End If

            Dim bAddPointIDs As Boolean = False
            Dim bAddLinkIDs As Boolean = False
            ' Declared outside the Try so the Finally release calls can reach them on every exit.
            Dim originsDataset As DatasetHandle = Nothing
            Dim destinationsDataset As DatasetHandle = Nothing
            Dim barriersDataset As DatasetHandle = Nothing

            Try
                Dim theNetwork As Network
                'Read the network
                theNetwork = NetworkStore.ReadNetwork(sNetworkName)

                'Test it to see if it is supported
                If theNetwork.Params.NetworkType <> NetworkType.NT_ESRIGeodatabaseLinks Then
                    ' Only NT_ESRIGeodatabaseLinks networks are accepted, checked before the point
                    ' layers are opened.
                    Dim sErrMsg As String = StringDecoder.Decode(70586) + NativeMethods.GetLastErrorMessage()

                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                'Read the origins dataset
                originsDataset = DatasetHandle.OpenDataset(originPointLayerName, "")
                ' Origins must open and be DET_FeatureDataset. Each failure returns 1 with its own
                ' caption.
                If originsDataset Is Nothing Then
                    Dim sErrMsg As String = gcsOriginSLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                ElseIf DatasetKind.GetDatasetType(originsDataset) <> enumDEDtype.DET_FeatureDataset Then
                    Dim sErrMsg As String = gcsOriginSLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                'Read the destinations dataset
                destinationsDataset = DatasetHandle.OpenDataset(destinationPointLayerName, "")
                ' Destinations get the same two checks. On failure the origins handle is released
                ' by Finally.
                If destinationsDataset Is Nothing Then
                    Dim sErrMsg As String = gcsDestinSLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                ElseIf DatasetKind.GetDatasetType(destinationsDataset) <> enumDEDtype.DET_FeatureDataset Then
                    Dim sErrMsg As String = gcsDestinSLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                    Return 1
                End If

                'Read the barriers dataset
                ' Barriers are optional. An empty name passes Nothing; a named layer that cannot
                ' be opened returns 1.
                If barriersLayerName <> "" Then
                    ' The barriers layer is opened only when named. A layer that fails to open or
                    ' has the wrong type returns 1.
                    barriersDataset = DatasetHandle.OpenDataset(barriersLayerName, "")
                    If barriersDataset Is Nothing Then
                        Dim sErrMsg As String = gcsBarriersLayerName + gcsCantFindLayer + NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                        Return 1
                    ElseIf DatasetKind.GetDatasetType(barriersDataset) <> enumDEDtype.DET_FeatureDataset Then
                        Dim sErrMsg As String = gcsBarriersLayerName + gcsNotDESource + NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sErrMsg, sLogMsg, False)
                        Return 1
                    End If
                End If

                'Test for valid conditions - provide an explanation if not so that we'll set bCanDo to false
                Dim sWhyCantDo As String = String.Empty

                LicenseChecker.RefreshLicense()

                Dim bCanDo As Boolean

                ' Proceeds only when the weighted total equals 10. For example, counts of 3, 3 and
                ' 1 give 6+3+1 = 10 and pass.
                If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then 'i.e. EPER inputs and GPS
                    ' The refused operation is reported as "Closest facilities".
                    Dim bEvalAllocated As Boolean = LicenseChecker.ReportLicenseProblem("Closest facilities")
                    sWhyCantDo = gcsAllErrID
                    bCanDo = False
                ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The vertex limit of 100 is inclusive and applies only under a non-full
                        ' license that has the extension.
                        Dim lNumVertices As Long = theNetwork.Vertices.Count()
                        'Not a large network
                        If lNumVertices <= 100 Then
                            bCanDo = True
                        Else 'Large network
                            sWhyCantDo = gcsLargeNetwork
                            bCanDo = False
                        End If
                    Else
                        sWhyCantDo = StringDecoder.Decode(55866)
                        bCanDo = False
                    End If
                Else
                    bCanDo = True
                End If

                Dim bIsValid As Boolean = EnvironmentSetup.InitializeEnvironment()
                bIsValid = EnvironmentSetup.InitializeEnvironment()

                'Output fname must not already exist
                If True = bCanDo Then
                    ' An existing sOutFName refuses the run. The check is skipped once licensing
                    ' has already refused it.
                    If True = DatasetHandle.OutputExists(sOutFName) Then
                        sWhyCantDo = StringDecoder.Decode(55887)
                        bCanDo = False
                    Else
                        bCanDo = True
                    End If
                End If

                If True = bCanDo Then
                    ' Logged before generateLocationAllocation runs, so an exception from the
                    ' generator follows this start message in the log.
                    Dim retval As Boolean = GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sLogMsg, True)

                    'Now create the out tables
                    Dim outPathMD As DatasetHandle = OdMatrixSelectors.generateLocationAllocation(theNetwork, originsDataset, destinationsDataset, sOutFName, tolerance, _
                                           facilities, travelToCustomer, barriersDataset, barriersDirectionField, bStraightLine, dCutOff)

                    ' A non-Nothing handle is disposed layer first, then dataset, and the run is
                    ' recorded with "True" against the network and output names.
                    If Not outPathMD Is Nothing Then
                        'Dispose
                        outPathMD.ActiveLayer.Dispose()
                        outPathMD.Dataset.Dispose()
                        'Performed successfully
                        GeneralConstants.WriteTransactionLogEntry(sLogMsg, sNetworkName, sOutFName, CStr(True), "", "")
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sLogMsg, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    Else
                        'Error message: travel unsuccessful
                        GeneralConstants.WriteTransactionLogEntry(sLogMsg, sNetworkName, sOutFName, CStr(False), "", "")
                        ' With bCanDo True, no reason text was set, so the logged failure message
                        ' has nothing appended.
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) + sWhyCantDo, sLogMsg, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 1
                    End If
                Else
                    'Failure - prompt and log
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) + sWhyCantDo, sLogMsg, True)
                    ' Refusals from licensing, network size or an existing output end here without
                    ' a transaction entry.
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

            Catch excError As System.Exception
                ' Any exception returns 1 after logging its message with the native error text.
                GeneralConstants.WriteToLogFile(excError.Message + NativeMethods.GetLastErrorMessage(), sLogMsg, True)
                Return 1
            Finally
                ' All three handles are passed to ReleaseDataset on every exit path.
                ReleaseDataset(originsDataset)
                ReleaseDataset(destinationsDataset)
                ReleaseDataset(barriersDataset)
            End Try
        End Function ' ClosestFacilities

    End Class
End Namespace
