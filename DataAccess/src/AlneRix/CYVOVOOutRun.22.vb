' Wraps network-analysis routines as entry points that return 0 on success and 1 on failure, and
' logs each failure instead of letting an exception escape. Every entry point runs the same
' sequence. It reads the named network and rejects the wrong network type, opens and type-checks
' any point and barrier layers, evaluates the licence gate and the vertex limit, and initialises
' the environment. It then refuses an output name that already exists, calls a selector routine
' and disposes the dataset handle that routine returns. Road-network routines go through
' OdMatrixSelectors and stream-network (SDN) routines through DataSelectors. Input layers opened
' here are released in Finally blocks.
Imports DataAccess
Imports GalneVio

Namespace AlneRix
Partial Public Class CYVOVOOutRun

    ''' <summary>
    ''' Partitions a road network around the features of a points layer and writes the result to
    ''' sOutFName. Optional barriers, a cutoff cost or cutoff field, and overlap permission are
    ''' passed straight through to OdMatrixSelectors.vdnPartitionNetwork. The default cutoffCosts of
    ''' 1000000000.0 is the value used when the caller gives none. Returns 0 only when the selector
    ''' returns a non-Nothing handle; every other path returns 1 after logging.
    ''' </summary>
    Public Function PartitionNetwork(ByVal sNetworkName As String, ByVal pointsLayerName As String, ByVal sOutFName As String, ByVal tolerance As Double,
                                     Optional ByVal barriersLayerName As String = "", Optional ByVal barriersDirectionField As String = "",
                                     Optional ByVal cutoffCosts As Double = 1000000000.0, Optional ByVal cutoffFieldName As String = "",
                                     Optional ByVal overlapsAllowed As Boolean = False) As Integer
        'returns 0 if it executes successfully, 1 if not
        Dim errFunName As String = StringDecoder.Decode(71219)
        Dim versionNotes As String = StringDecoder.Decode(71252)
        Dim noSymptoms As String = StringDecoder.Decode(2640)
        Dim somewhatStable As Boolean = False 'good initial tests unless it says otherwise
        Dim productionReady As Boolean = False 'works well enough to put in a tool
        ' Both layer handles are declared outside Try so that the Finally block can release them
        ' on every exit, including the early Return 1 paths.
        Dim vPtLayer As DatasetHandle = Nothing
        Dim vBarrierLayer As DatasetHandle = Nothing

        Try
            ' If ReadNetwork returns Nothing, the Params access on the next line throws a
            ' NullReferenceException, and the Catch block logs it and returns 1.
            Dim theNetwork As Network = NetworkStore.ReadNetwork(sNetworkName)
            ' Only Road networks are accepted here; the SDN routines further down check for
            ' NetworkType.SDN instead.
            If Not theNetwork.Params.NetworkType = NetworkType.Road Then
                ' Each validation message joins a decoded text with
                ' NativeMethods.GetLastErrorMessage(), so the log also carries whatever native
                ' error is pending at that moment.
                Dim errstr As String = StringDecoder.Decode(70586) & NativeMethods.GetLastErrorMessage()
                GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                Return 1
            End If
            'read points layer
            vPtLayer = DatasetHandle.OpenDataset(pointsLayerName, "")
            ' A Nothing handle means the layer could not be opened. Returning here still runs
            ' Finally, which passes the Nothing handle to ReleaseDataset.
            If vPtLayer Is Nothing Then
                Dim errstr As String = StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage()
                GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                Return 1
            End If
            ' The layer's type string must equal the decoded value for key 324. The barrier layer
            ' is compared against the same key, so points and barriers must report the same
            ' dataset type.
            If Not DatasetKind.GetDatasetType(vPtLayer) = StringDecoder.Decode(324) Then
                Dim errstr As String = StringDecoder.Decode(3411) & NativeMethods.GetLastErrorMessage()
                GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                Return 1
            End If
            'read barriers layer
            ' An empty barrier name means no barriers. vBarrierLayer then stays Nothing and is
            ' passed on as Nothing.
            If Not barriersLayerName = "" Then
                ' The barrier layer is opened only when a name is given; the checks below mirror
                ' the points-layer checks but use their own open-failure message key.
                vBarrierLayer = DatasetHandle.OpenDataset(barriersLayerName, "")
                If vBarrierLayer Is Nothing Then
                    Dim errstr As String = StringDecoder.Decode(70649) & NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                    Return 1
                End If
                ' This type mismatch logs the same message key (3411) as the points-layer
                ' mismatch.
                If Not DatasetKind.GetDatasetType(vBarrierLayer) = StringDecoder.Decode(324) Then
                    Dim errstr As String = StringDecoder.Decode(3411) & NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                    Return 1
                End If
            End If


            ' canUseThread decides whether the selector runs at all. whyNot holds the reason for a
            ' refusal and is empty whenever canUseThread ends up True.
            Dim canUseThread As Boolean
            Dim whyNot As String = String.Empty
            ' The licence state is refreshed before the lookup-table sum and the licence level are
            ' read below.
            LicenseChecker.RefreshLicense()
            ' The run proceeds only when twice CountBuffer(5) plus CountBuffer(2) plus
            ' CountBuffer(9) equals exactly 10. For example, counts of 3, 2 and 2 give 6 + 2 + 2 =
            ' 10 and pass, while 3, 2 and 3 give 11 and refuse.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                ' Whatever ReportLicenseProblem returns, this branch refuses the run and logs the
                ' reason set on the next line.
                Dim threadCreated As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                ' This reason is appended to the refusal message logged in the Else branch near
                ' the end.
                whyNot = StringDecoder.Decode(55714)
                canUseThread = False
            Else
                ' A full licence level skips the size limit entirely. Anything less depends on
                ' whether an extension is present.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The vertex count is read only on the extension path, where the size of
                        ' the network decides the outcome.
                        Dim nbrVertices As Long = theNetwork.Vertices.Count()
                        ' The limit is strict: a network with 100 vertices runs, while one with
                        ' 101 is refused with its own reason.
                        If nbrVertices > 100 Then
                            whyNot = StringDecoder.Decode(70720)
                            canUseThread = False
                        Else
                            canUseThread = True
                        End If
                    Else
                        ' Without a full licence and without the extension, the run is refused
                        ' whatever the network size.
                        whyNot = StringDecoder.Decode(55866)
                        canUseThread = False
                    End If
                Else
                    canUseThread = True
                End If
            End If

            ' Environment initialisation runs on both the permitted and the refused path, before
            ' the output check. Its Boolean result does not feed into canUseThread.
            Dim bringupLicenseForm As Boolean = EnvironmentSetup.InitializeEnvironment()
            bringupLicenseForm = EnvironmentSetup.InitializeEnvironment()


            If canUseThread Then
                Dim ofile As String = sOutFName
                ' The output check runs only if the licence gate passed, so a licence refusal
                ' keeps its own reason in whyNot. An existing output name refuses the run rather
                ' than being overwritten.
                If DatasetHandle.OutputExists(ofile) Then
                    whyNot = StringDecoder.Decode(55887)
                    canUseThread = False
                Else
                    ' Restates True, since this branch is only reached when canUseThread was
                    ' already True.
                    canUseThread = True
                End If
            End If

            If canUseThread Then
                ' The start message is logged only once every check has passed, just before the
                ' selector is called.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), errFunName, True)
                ' Arguments follow the selector's own parameter order: cutoff values come before
                ' the barrier layer. The last argument is always False from this entry point. A
                ' Nothing vBarrierLayer is passed when no barrier name was given.
                Dim v2 As DatasetHandle = OdMatrixSelectors.vdnPartitionNetwork(theNetwork, sOutFName, vPtLayer, tolerance, cutoffCosts, cutoffFieldName,
                                    vBarrierLayer, barriersDirectionField, overlapsAllowed, False)
                ' A Nothing result is the selector's failure signal. whyNot is empty on this path,
                ' so the logged failure message consists of its decoded prefix alone.
                If v2 Is Nothing Then
                    ' A transaction log entry is written only on paths where the selector actually
                    ' ran, with False for failure and True for success. Refusals before the call
                    ' leave no transaction entry.
                    GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, False)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & whyNot, errFunName, True)
                    ' The closing line, logged with an empty function name, ends the log block on
                    ' the failure path, the success path and the refusal path alike.
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If
                ' The returned handle is not covered by the Finally block, so its active layer and
                ' then its dataset are disposed here, before the success entries are logged.
                v2.ActiveLayer.Dispose() : v2.Dataset.Dispose()

                GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Else
                ' Refused path: the decoded failure prefix is followed by the specific reason
                ' chosen above, such as the vertex limit or an existing output.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & whyNot, errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            ' Reached only after the selector returned a handle and the success lines were logged.
            Return 0
        Catch ex As Exception
            ' Any exception inside Try ends up here, for example from a Nothing network or from a
            ' selector that throws. The exception text and the native last error are logged
            ' together.
            Dim errstr As String = ex.Message & NativeMethods.GetLastErrorMessage()
            GeneralConstants.WriteToLogFile(errstr, errFunName, True)
            Return 1
        Finally
            ' Runs on every exit from Try, including the validation returns, so both input layers
            ' are handed back whether or not they were ever opened.
            ReleaseDataset(vPtLayer)
            ReleaseDataset(vBarrierLayer)
        End Try
    End Function

    ''' <summary>
    ''' Same validation and licence sequence as PartitionNetwork, but it calls
    ''' OdMatrixSelectors.vdnIdentifyUnreachableLinks. That call takes only the points layer, the
    ''' snapping tolerance and optional barriers, with no cutoff or overlap options. It returns 0
    ''' only when the selector produces a handle.
    ''' </summary>
    Public Function IdentifyUnreachableLinks(ByVal sNetworkName As String, ByVal pointsLayerName As String, ByVal sOutFName As String, ByVal tolerance As Double,
                                     Optional ByVal barriersLayerName As String = "", Optional ByVal barriersDirectionField As String = "") As Integer
        'returns 0 if it executes successfully, 1 if not
        Dim errFunName As String = StringDecoder.Decode(71287)
        Dim versionNotes As String = StringDecoder.Decode(71336)
        Dim noSymptoms As String = StringDecoder.Decode(2640)
        Dim somewhatStable As Boolean = False 'good initial tests unless it says otherwise
        Dim productionReady As Boolean = False 'works well enough to put in a tool
        ' Declared outside Try for the same reason as in PartitionNetwork: the Finally block must
        ' be able to release them.
        Dim vPtLayer As DatasetHandle = Nothing
        Dim vBarrierLayer As DatasetHandle = Nothing

        Try
            ' A Nothing network makes the next line throw, and the Catch block then returns 1.
            Dim theNetwork As Network = NetworkStore.ReadNetwork(sNetworkName)
            ' Only Road networks are accepted.
            If Not theNetwork.Params.NetworkType = NetworkType.Road Then
                Dim errstr As String = StringDecoder.Decode(70586) & NativeMethods.GetLastErrorMessage()
                GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                Return 1
            End If
            'read points layer
            vPtLayer = DatasetHandle.OpenDataset(pointsLayerName, "")
            ' An unopened points layer ends the call with 1, and Finally still runs.
            If vPtLayer Is Nothing Then
                Dim errstr As String = StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage()
                GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                Return 1
            End If
            ' The points layer must report the same dataset type as in PartitionNetwork (key 324).
            If Not DatasetKind.GetDatasetType(vPtLayer) = StringDecoder.Decode(324) Then
                Dim errstr As String = StringDecoder.Decode(3411) & NativeMethods.GetLastErrorMessage()
                GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                Return 1
            End If
            'read barriers layer
            If Not barriersLayerName = "" Then
                ' Opened only for a non-empty barrier name; otherwise vBarrierLayer stays Nothing
                ' and is passed on as Nothing.
                vBarrierLayer = DatasetHandle.OpenDataset(barriersLayerName, "")
                If vBarrierLayer Is Nothing Then
                    Dim errstr As String = StringDecoder.Decode(70649) & NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                    Return 1
                End If
                ' The barrier layer must report the same type as the points layer.
                If Not DatasetKind.GetDatasetType(vBarrierLayer) = StringDecoder.Decode(324) Then
                    Dim errstr As String = StringDecoder.Decode(3411) & NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                    Return 1
                End If
            End If


            Dim canUseThread As Boolean
            Dim whyNot As String = String.Empty
            LicenseChecker.RefreshLicense()
            ' The same lookup-table sum must equal exactly 10; any other total refuses the run.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                ' Whatever ReportLicenseProblem returns, this branch still refuses the run.
                Dim threadCreated As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                whyNot = StringDecoder.Decode(55714)
                canUseThread = False
            Else
                ' Full licence means no vertex limit; otherwise the extension and the 100-vertex
                ' ceiling decide.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        Dim nbrVertices As Long = theNetwork.Vertices.Count()
                        ' Strictly greater than 100 refuses, so exactly 100 vertices is still
                        ' allowed.
                        If nbrVertices > 100 Then
                            whyNot = StringDecoder.Decode(70720)
                            canUseThread = False
                        Else
                            canUseThread = True
                        End If
                    Else
                        ' No full licence and no extension refuses regardless of network size.
                        whyNot = StringDecoder.Decode(55866)
                        canUseThread = False
                    End If
                Else
                    canUseThread = True
                End If
            End If

            ' Runs before the output check whether or not the run was refused.
            Dim bringupLicenseForm As Boolean = EnvironmentSetup.InitializeEnvironment()
            bringupLicenseForm = EnvironmentSetup.InitializeEnvironment()


            If canUseThread Then
                Dim ofile As String = sOutFName
                ' An existing output refuses the run instead of replacing the output.
                If DatasetHandle.OutputExists(ofile) Then
                    whyNot = StringDecoder.Decode(55887)
                    canUseThread = False
                Else
                    canUseThread = True
                End If
            End If

            If canUseThread Then
                ' Logged only once all checks have passed.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), errFunName, True)
                ' Barriers and their direction field are forwarded unchanged; an empty barrier
                ' name arrives here as a Nothing layer.
                Dim v2 As DatasetHandle = OdMatrixSelectors.vdnIdentifyUnreachableLinks(theNetwork, sOutFName, vPtLayer, tolerance,
                                    vBarrierLayer, barriersDirectionField)
                ' Nothing from the selector is treated as failure; whyNot is empty here, so only
                ' the decoded prefix is logged.
                If v2 Is Nothing Then
                    GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, False)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & whyNot, errFunName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If
                ' The result handle must be disposed here, since only the input layers are
                ' released in Finally.
                v2.ActiveLayer.Dispose() : v2.Dataset.Dispose()

                ' The success transaction entry comes after disposal, so a dispose exception would
                ' go to Catch instead.
                GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Else
                ' Refusal path: no transaction entry is written and the stored reason is appended.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & whyNot, errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            Return 0
        Catch ex As Exception
            ' The exception message is combined with the native last error before logging.
            Dim errstr As String = ex.Message & NativeMethods.GetLastErrorMessage()
            GeneralConstants.WriteToLogFile(errstr, errFunName, True)
            Return 1
        Finally
            ' Always executed, so the input handles are released on every return, whether 0 or 1.
            ReleaseDataset(vPtLayer)
            ReleaseDataset(vBarrierLayer)
        End Try
    End Function

    ''' <summary>
    ''' Runs the stream-network sink search over the whole network and writes it to sOutFName. It
    ''' takes no input layers, so it has no Finally block. It returns 0 only when
    ''' DataSelectors.vdnSDNFindSinks returns a handle.
    ''' </summary>
    Public Function SDNFindSinks(ByVal sNetworkName As String, ByVal sOutFName As String) As Integer
        'returns 0 if it executes successfully, 1 if not
        Dim errFunName As String = StringDecoder.Decode(71389)
        Dim versionNotes As String = StringDecoder.Decode(71414)
        Dim noSymptoms As String = StringDecoder.Decode(2640)
        Dim somewhatStable As Boolean = False 'good initial tests unless it says otherwise
        Dim productionReady As Boolean = False 'works well enough to put in a tool

        Try
            'read the network from the Network Store
            Dim theNetwork As Network = NetworkStore.ReadNetwork(sNetworkName)
            ' Only SDN networks are accepted here, the reverse of the Road check above. A Nothing
            ' network throws on this line and is handled by Catch.
            If Not (theNetwork.Params.NetworkType = NetworkType.SDN) Then
                ' This message key (71433) is shared by every SDN entry point for the wrong-type
                ' case.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(71433) & NativeMethods.GetLastErrorMessage(), errFunName, False)
                Return 1
            End If

            'check for limits and licensing
            Dim canUseThread As Boolean
            ' Stays empty unless a licence, size or output check refuses the run.
            Dim whyNot As String = String.Empty
            ' The licence state is refreshed before it is read.
            LicenseChecker.RefreshLicense()
            ' Passes only when the weighted sum is exactly 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                ' The return value of ReportLicenseProblem is not used to decide the outcome; this
                ' branch always refuses.
                Dim threadCreated As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                whyNot = StringDecoder.Decode(55714)
                canUseThread = False
            Else
                ' Full licence skips the vertex limit.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Counted only on the extension path; networks above 100 vertices are
                        ' refused there.
                        Dim nbrVertices As Long = theNetwork.Vertices.Count()
                        If nbrVertices > 100 Then
                            whyNot = StringDecoder.Decode(70720)
                            canUseThread = False
                        Else
                            canUseThread = True
                        End If
                    Else
                        ' No extension and no full licence refuses regardless of size.
                        whyNot = StringDecoder.Decode(55866)
                        canUseThread = False
                    End If
                Else
                    canUseThread = True
                End If
            End If

            ' Environment set-up happens before the output check on every path that gets this far.
            Dim bringupLicenseForm As Boolean = EnvironmentSetup.InitializeEnvironment()
            bringupLicenseForm = EnvironmentSetup.InitializeEnvironment()
            If canUseThread Then
                Dim ofile As String = sOutFName
                ' An existing output refuses the run rather than being overwritten.
                If DatasetHandle.OutputExists(ofile) Then
                    whyNot = StringDecoder.Decode(55887)
                    canUseThread = False
                Else
                    canUseThread = True
                End If
            End If

            If canUseThread Then
                ' The start message precedes the selector call.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), errFunName, True)
                ' Takes only the network and the output name; a Nothing return means failure.
                Dim v2 As DatasetHandle = DataSelectors.vdnSDNFindSinks(theNetwork, sOutFName)
                If v2 Is Nothing Then
                    ' Failure after the call is recorded in the transaction log, unlike refusals
                    ' before it.
                    GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, False)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & whyNot, errFunName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If
                ' The returned handle is disposed here, layer first and then dataset, because no
                ' Finally block covers it.
                v2.ActiveLayer.Dispose() : v2.Dataset.Dispose()

                ' Logged only after disposal has succeeded.
                GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Else
                ' Refusal path: the stored reason follows the decoded prefix and no transaction
                ' entry is written.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & whyNot, errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            Return 0
        Catch ex As Exception
            ' Exceptions, including one from a Nothing network, are logged and turned into 1.
            Dim errstr As String = ex.Message & NativeMethods.GetLastErrorMessage()
            GeneralConstants.WriteToLogFile(errstr, errFunName, True)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Same structure as SDNFindSinks but calls DataSelectors.vdnSDNFindSources. It takes no input
    ''' layers, returns 0 only when that call yields a handle, and returns 1 on any refusal, failure
    ''' or exception.
    ''' </summary>
    Public Function SDNFindSources(ByVal sNetworkName As String, ByVal sOutFName As String) As Integer
        'returns 0 if it executes successfully, 1 if not
        Dim errFunName As String = StringDecoder.Decode(71504)
        Dim versionNotes As String = StringDecoder.Decode(71533)
        Dim noSymptoms As String = StringDecoder.Decode(2640)
        Dim somewhatStable As Boolean = False 'good initial tests unless it says otherwise
        Dim productionReady As Boolean = False 'works well enough to put in a tool

        Try
            'read the network from the Network Store
            Dim theNetwork As Network = NetworkStore.ReadNetwork(sNetworkName)
            ' Accepts only SDN networks; a Nothing network throws here and goes to Catch.
            If Not (theNetwork.Params.NetworkType = NetworkType.SDN) Then
                ' Uses the same wrong-type message key as the other SDN entry points.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(71433) & NativeMethods.GetLastErrorMessage(), errFunName, False)
                Return 1
            End If

            'check for limits and licensing
            Dim canUseThread As Boolean
            ' Empty unless a check below refuses the run.
            Dim whyNot As String = String.Empty
            LicenseChecker.RefreshLicense()
            ' A weighted sum other than exactly 10 refuses the run.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                ' This branch refuses the run whatever ReportLicenseProblem returns.
                Dim threadCreated As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                whyNot = StringDecoder.Decode(55714)
                canUseThread = False
            Else
                ' A full licence bypasses the vertex limit.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Counted only on the extension path; more than 100 vertices refuses.
                        Dim nbrVertices As Long = theNetwork.Vertices.Count()
                        If nbrVertices > 100 Then
                            whyNot = StringDecoder.Decode(70720)
                            canUseThread = False
                        Else
                            canUseThread = True
                        End If
                    Else
                        ' Neither full licence nor extension: refused regardless of size.
                        whyNot = StringDecoder.Decode(55866)
                        canUseThread = False
                    End If
                Else
                    canUseThread = True
                End If
            End If

            ' Runs before the output check on both permitted and refused paths.
            Dim bringupLicenseForm As Boolean = EnvironmentSetup.InitializeEnvironment()
            bringupLicenseForm = EnvironmentSetup.InitializeEnvironment()
            If canUseThread Then
                Dim ofile As String = sOutFName
                ' Refuses the run when the output name already exists.
                If DatasetHandle.OutputExists(ofile) Then
                    whyNot = StringDecoder.Decode(55887)
                    canUseThread = False
                Else
                    canUseThread = True
                End If
            End If

            If canUseThread Then
                ' Logged just before the selector runs.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), errFunName, True)
                ' The network and output name are all the selector receives.
                Dim v2 As DatasetHandle = DataSelectors.vdnSDNFindSources(theNetwork, sOutFName)
                If v2 Is Nothing Then
                    ' The failure transaction entry is written because the selector was actually
                    ' attempted.
                    GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, False)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & whyNot, errFunName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If
                ' The handle must be disposed here, since this method has no Finally block.
                v2.ActiveLayer.Dispose() : v2.Dataset.Dispose()

                ' The success entry follows disposal.
                GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Else
                ' Refused path: no transaction entry, only the reason and the closing line.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & whyNot, errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            Return 0
        Catch ex As Exception
            ' Any thrown error is logged with the native last error and returns 1.
            Dim errstr As String = ex.Message & NativeMethods.GetLastErrorMessage()
            GeneralConstants.WriteToLogFile(errstr, errFunName, True)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Same structure as the other SDN entry points, using DataSelectors.vdnSDNCheckForLoops.
    ''' Unlike them, it writes no start message before the selector call. It returns 0 only when
    ''' that call yields a handle.
    ''' </summary>
    Public Function SDNCheckForLoops(ByVal sNetworkName As String, ByVal sOutFName As String) As Integer
        'returns 0 if it executes successfully, 1 if not
        Dim errFunName As String = StringDecoder.Decode(71558)
        Dim versionNotes As String = StringDecoder.Decode(71591)
        Dim noSymptoms As String = StringDecoder.Decode(2640)
        Dim somewhatStable As Boolean = False 'good initial tests unless it says otherwise
        Dim productionReady As Boolean = False 'works well enough to put in a tool

        Try
            'read the network from the Network Store
            Dim theNetwork As Network = NetworkStore.ReadNetwork(sNetworkName)
            ' Only SDN networks are accepted; a Nothing network throws here and is caught below.
            If Not (theNetwork.Params.NetworkType = NetworkType.SDN) Then
                ' Uses the shared SDN wrong-type message key.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(71433) & NativeMethods.GetLastErrorMessage(), errFunName, False)
                Return 1
            End If

            'check for limits and licensing
            Dim canUseThread As Boolean
            ' Left empty when every check passes.
            Dim whyNot As String = String.Empty
            LicenseChecker.RefreshLicense()
            ' Passes only when the weighted lookup-table sum equals 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                ' The result is ignored; this branch refuses regardless.
                Dim threadCreated As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                whyNot = StringDecoder.Decode(55714)
                canUseThread = False
            Else
                ' Full licence means no size limit.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Counted on the extension path only; 101 or more vertices refuses.
                        Dim nbrVertices As Long = theNetwork.Vertices.Count()
                        If nbrVertices > 100 Then
                            whyNot = StringDecoder.Decode(70720)
                            canUseThread = False
                        Else
                            canUseThread = True
                        End If
                    Else
                        ' No extension and no full licence: refused.
                        whyNot = StringDecoder.Decode(55866)
                        canUseThread = False
                    End If
                Else
                    canUseThread = True
                End If
            End If

            ' Environment set-up runs before the output check whatever the licence outcome.
            Dim bringupLicenseForm As Boolean = EnvironmentSetup.InitializeEnvironment()
            bringupLicenseForm = EnvironmentSetup.InitializeEnvironment()
            If canUseThread Then
                Dim ofile As String = sOutFName
                ' An existing output name refuses the run.
                If DatasetHandle.OutputExists(ofile) Then
                    whyNot = StringDecoder.Decode(55887)
                    canUseThread = False
                Else
                    canUseThread = True
                End If
            End If

            If canUseThread Then
                ' Called directly, with no start message logged first.
                Dim v2 As DatasetHandle = DataSelectors.vdnSDNCheckForLoops(theNetwork, sOutFName)
                If v2 Is Nothing Then
                    ' The failure transaction entry is written because the selector ran.
                    GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, False)
                    ' whyNot is empty on this path, so the message is the decoded prefix alone.
                    Dim sAction As String = StringDecoder.Decode(36796) & whyNot
                    GeneralConstants.WriteToLogFile(sAction, errFunName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If
                ' Disposes the returned layer and dataset; nothing else releases this handle.
                v2.ActiveLayer.Dispose() : v2.Dataset.Dispose()

                ' The success entry follows disposal.
                GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, True)
                ' The success text is built into a local and then logged with the function name.
                Dim sAction2 As String = StringDecoder.Decode(55914)
                GeneralConstants.WriteToLogFile(sAction2, errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Else
                ' Refused path: the stored reason is appended and no transaction entry is written.
                Dim sAction As String = StringDecoder.Decode(36796) & whyNot
                GeneralConstants.WriteToLogFile(sAction, errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            Return 0
        Catch ex As Exception
            ' Exceptions from any step are logged and returned as 1.
            Dim errstr As String = ex.Message & NativeMethods.GetLastErrorMessage()
            GeneralConstants.WriteToLogFile(errstr, errFunName, True)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Traces the stream network from the features of a points layer, either upstream or downstream
    ''' as chosen by sDirection, optionally stopping at barriers. The result is written to
    ''' sOutFName. The direction is checked only after the licence and output checks, so an unknown
    ''' direction is reported only when those pass. Returns 0 only when the trace returns a handle.
    ''' </summary>
    Public Function SDNTraverseNetwork(ByVal sNetworkName As String, ByVal pointsLayerName As String, ByVal sOutFName As String, ByVal tolerance As Double, ByVal sDirection As String,
                                       Optional ByVal barriersLayerName As String = "") As Integer
        'returns 0 if it executes successfully, 1 if not
        Dim errFunName As String = StringDecoder.Decode(71622)
        Dim versionNotes As String = StringDecoder.Decode(71659)
        Dim noSymptoms As String = StringDecoder.Decode(2640)
        Dim somewhatStable As Boolean = False 'good initial tests unless it says otherwise
        Dim productionReady As Boolean = False 'works well enough to put in a tool
        ' Declared outside Try so that Finally can release both layers on every exit.
        Dim vPtLayer As DatasetHandle = Nothing
        Dim vBarrierLayer As DatasetHandle = Nothing

        Try
            'read the network from the Network Store
            Dim theNetwork As Network = NetworkStore.ReadNetwork(sNetworkName)
            ' Only SDN networks are accepted; a Nothing network throws here and goes to Catch.
            If Not (theNetwork.Params.NetworkType = NetworkType.SDN) Then
                ' Uses the shared SDN wrong-type message key.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(71433) & NativeMethods.GetLastErrorMessage(), errFunName, False)
                Return 1
            End If
            'read points
            vPtLayer = DatasetHandle.OpenDataset(pointsLayerName, "")
            ' An unopened points layer returns 1, and Finally still releases both handles.
            If vPtLayer Is Nothing Then
                Dim errstr As String = StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage()
                GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                Return 1
            End If
            ' The points layer must report the dataset type for key 324.
            If Not DatasetKind.GetDatasetType(vPtLayer) = StringDecoder.Decode(324) Then
                Dim errstr As String = StringDecoder.Decode(3411) & NativeMethods.GetLastErrorMessage()
                GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                Return 1
            End If

            'read barriers layer
            ' An empty barrier name passes Nothing to the trace.
            If Not barriersLayerName = "" Then
                ' Opened only for a non-empty name; it must satisfy the same open and type checks
                ' as the points layer.
                vBarrierLayer = DatasetHandle.OpenDataset(barriersLayerName, "")
                If vBarrierLayer Is Nothing Then
                    Dim errstr As String = StringDecoder.Decode(70649) & NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                    Return 1
                End If
                ' Same type requirement and message key as the points layer.
                If Not DatasetKind.GetDatasetType(vBarrierLayer) = StringDecoder.Decode(324) Then
                    Dim errstr As String = StringDecoder.Decode(3411) & NativeMethods.GetLastErrorMessage()
                    GeneralConstants.WriteToLogFile(errstr, errFunName, False)
                    Return 1
                End If
            End If

            'check for limits and licensing
            Dim canUseThread As Boolean
            ' Empty unless a licence, size or output check refuses the run.
            Dim whyNot As String = String.Empty
            LicenseChecker.RefreshLicense()
            ' Any total other than exactly 10 refuses the run.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                ' The return value is not used; the run is refused either way.
                Dim threadCreated As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                whyNot = StringDecoder.Decode(55714)
                canUseThread = False
            Else
                ' A full licence skips the vertex limit.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Counted only on the extension path; more than 100 vertices refuses.
                        Dim nbrVertices As Long = theNetwork.Vertices.Count()
                        If nbrVertices > 100 Then
                            whyNot = StringDecoder.Decode(70720)
                            canUseThread = False
                        Else
                            canUseThread = True
                        End If
                    Else
                        ' No extension and no full licence refuses regardless of size.
                        whyNot = StringDecoder.Decode(55866)
                        canUseThread = False
                    End If
                Else
                    canUseThread = True
                End If
            End If

            ' Runs before the output check whatever the licence outcome.
            Dim bringupLicenseForm As Boolean = EnvironmentSetup.InitializeEnvironment()
            bringupLicenseForm = EnvironmentSetup.InitializeEnvironment()
            If canUseThread Then
                Dim ofile As String = sOutFName
                ' An existing output refuses the run instead of being overwritten.
                If DatasetHandle.OutputExists(ofile) Then
                    whyNot = StringDecoder.Decode(55887)
                    canUseThread = False
                Else
                    canUseThread = True
                End If
            End If

            If canUseThread Then
                'check direction value
                Dim v2 As DatasetHandle
                ' The argument is lowercased before being compared with the two case labels. A
                ' Nothing sDirection throws here, and Catch turns that into 1.
                Select Case sDirection.ToLower
                    ' The first label selects an upstream trace. The start message is logged only
                    ' once a direction has matched.
                    Case StringDecoder.Decode(71694)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), errFunName, True)
                        ' The barrier direction argument is always an empty string from this entry
                        ' point. vBarrierLayer is Nothing when no barrier name was given.
                        v2 = DataSelectors.vdnSDNTraverseNetwork(theNetwork, sOutFName, vPtLayer, tolerance, SDNAlgorithms.SDNTraceDirection.Upstream, vBarrierLayer, "")
                    ' The second label selects a downstream trace with the same remaining
                    ' arguments.
                    Case StringDecoder.Decode(71711)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), errFunName, True)
                        v2 = DataSelectors.vdnSDNTraverseNetwork(theNetwork, sOutFName, vPtLayer, tolerance, SDNAlgorithms.SDNTraceDirection.Downstream, vBarrierLayer, "")
                    ' An unrecognised direction returns 1 after its own message, with no
                    ' transaction entry and no closing line. Finally still releases the layers.
                    Case Else
                        Dim sAction As String = StringDecoder.Decode(71732) & NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sAction, errFunName, False)
                        Return 1
                End Select
                ' A Nothing trace result is failure; whyNot is empty here, so only the decoded
                ' prefix is logged.
                If v2 Is Nothing Then
                    ' Recorded in the transaction log because the trace was attempted.
                    GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, False)
                    Dim sAction As String = StringDecoder.Decode(36796) & whyNot
                    GeneralConstants.WriteToLogFile(sAction, errFunName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If
                ' The trace result is disposed here; Finally releases only the input layers.
                v2.ActiveLayer.Dispose() : v2.Dataset.Dispose()

                ' The success entry follows disposal.
                GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, True)
                Dim sAction2 As String = StringDecoder.Decode(55914)
                GeneralConstants.WriteToLogFile(sAction2, errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Else
                ' Refused path: the stored reason is appended and no transaction entry is written.
                Dim sAction As String = StringDecoder.Decode(36796) & whyNot
                GeneralConstants.WriteToLogFile(sAction, errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            Return 0
        Catch ex As Exception
            ' The exception text is logged with the native last error and 1 is returned.
            Dim errstr As String = ex.Message & NativeMethods.GetLastErrorMessage()
            GeneralConstants.WriteToLogFile(errstr, errFunName, True)
            Return 1
        Finally
            ' Always runs, so the input layers are released after success, failure, refusal or an
            ' exception.
            ReleaseDataset(vPtLayer)
            ReleaseDataset(vBarrierLayer)
        End Try
    End Function

    ''' <summary>
    ''' Orders the stream network with the scheme named by sClassification and writes the result to
    ''' sOutFName. The name is matched case-insensitively against two labels that map to Strahler or
    ''' Shreve. Returns 0 only when DataSelectors.vdnSDNClassifyStreams returns a handle.
    ''' </summary>
    Public Function SDNClassifyStreams(ByVal sNetworkName As String, ByVal sOutFName As String, ByVal sClassification As String) As Integer
        'returns 0 if it executes successfully, 1 if not
        Dim errFunName As String = StringDecoder.Decode(71785)
        Dim versionNotes As String = StringDecoder.Decode(71822)
        Dim noSymptoms As String = StringDecoder.Decode(2640)
        Dim somewhatStable As Boolean = False 'good initial tests unless it says otherwise
        Dim productionReady As Boolean = False 'works well enough to put in a tool

        Try
            'read the network from the Network Store
            Dim theNetwork As Network = NetworkStore.ReadNetwork(sNetworkName)
            ' Only SDN networks are accepted; a Nothing network throws here and is caught below.
            If Not (theNetwork.Params.NetworkType = NetworkType.SDN) Then
                ' Uses the shared SDN wrong-type message key.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(71433) & NativeMethods.GetLastErrorMessage(), errFunName, False)
                Return 1
            End If

            'check for limits and licensing
            Dim canUseThread As Boolean
            ' Stays empty when every check passes.
            Dim whyNot As String = String.Empty
            LicenseChecker.RefreshLicense()
            ' Passes only when the weighted sum equals exactly 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                ' This branch refuses the run whatever ReportLicenseProblem returns.
                Dim threadCreated As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                whyNot = StringDecoder.Decode(55714)
                canUseThread = False
            Else
                ' A full licence skips the vertex limit.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Counted only with the extension; above 100 vertices the run is refused.
                        Dim nbrVertices As Long = theNetwork.Vertices.Count()
                        If nbrVertices > 100 Then
                            whyNot = StringDecoder.Decode(70720)
                            canUseThread = False
                        Else
                            canUseThread = True
                        End If
                    Else
                        ' Refused when there is neither a full licence nor the extension.
                        whyNot = StringDecoder.Decode(55866)
                        canUseThread = False
                    End If
                Else
                    canUseThread = True
                End If
            End If

            ' Runs before the output check on every path that gets this far.
            Dim bringupLicenseForm As Boolean = EnvironmentSetup.InitializeEnvironment()
            bringupLicenseForm = EnvironmentSetup.InitializeEnvironment()
            If canUseThread Then
                Dim ofile As String = sOutFName
                ' An existing output refuses the run.
                If DatasetHandle.OutputExists(ofile) Then
                    whyNot = StringDecoder.Decode(55887)
                    canUseThread = False
                Else
                    canUseThread = True
                End If
            End If

            If canUseThread Then
                ' The start message is logged before the classification name is validated, so an
                ' invalid name still follows a start message.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), errFunName, True)
                'check for valid value for classification
                Dim strClassification As String = sClassification.ToLower
                ' Assigned in both matching cases below; the Case Else branch returns before the
                ' variable is used.
                Dim classification As StreamClassification
                ' Compared after lowercasing; a Nothing sClassification throws on the ToLower call
                ' above and is handled by Catch.
                Select Case strClassification
                    Case StringDecoder.Decode(71853)
                        classification = StreamClassification.Strahler
                    Case StringDecoder.Decode(71870)
                        classification = StreamClassification.Shreve
                    ' An unknown scheme returns 1 with its own message, without a transaction
                    ' entry or closing line.
                    Case Else
                        Dim sAction As String = StringDecoder.Decode(71883) & NativeMethods.GetLastErrorMessage()
                        GeneralConstants.WriteToLogFile(sAction, errFunName, False)
                        Return 1
                End Select
                ' The result handle reuses the name vPtLayer but is local to this block. No input
                ' layer is opened in this method.
                Dim vPtLayer As DatasetHandle = DataSelectors.vdnSDNClassifyStreams(theNetwork, sOutFName, classification)
                ' A Nothing result is failure; whyNot is empty here, so only the decoded prefix is
                ' logged.
                If vPtLayer Is Nothing Then
                    ' The failure is recorded in the transaction log because the classification
                    ' was attempted.
                    GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, False)
                    Dim sAction As String = StringDecoder.Decode(36796) & whyNot
                    GeneralConstants.WriteToLogFile(sAction, errFunName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If
                ' Disposed here, since this method has no Finally block.
                vPtLayer.ActiveLayer.Dispose() : vPtLayer.Dataset.Dispose()

                ' The success entry follows disposal.
                GeneralConstants.WriteTransactionLogEntry(errFunName, sNetworkName, sOutFName, True)
                Dim sAction2 As String = StringDecoder.Decode(55914)
                GeneralConstants.WriteToLogFile(sAction2, errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Else
                ' Refused path: the stored reason is appended and no transaction entry is written.
                Dim sAction As String = StringDecoder.Decode(36796) & whyNot
                GeneralConstants.WriteToLogFile(sAction, errFunName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            Return 0
        Catch ex As Exception
            ' Any exception is logged with the native last error and returned as 1.
            Dim errstr As String = ex.Message & NativeMethods.GetLastErrorMessage()
            GeneralConstants.WriteToLogFile(errstr, errFunName, True)
            Return 1
        End Try
    End Function

End Class
End Namespace
