' Runs several geoprocessing operations, all built on one pattern: open and type-check the inputs,
' decide through a license check whether the run may go ahead, refuse if an output name is already
' taken, then hand the opened inputs to a worker routine in another module and report the outcome.
' Two of the functions first read a network by name from GalneVio.NetworkStore and require a
' particular network type; the others work on a single input dataset. Each function returns 0 only
' when its worker returns a non-Nothing output handle, and 1 on any refusal, processing failure or
' exception. Input handles opened here are handed to ReleaseDataset in each Finally block. Output
' handles are disposed right after a successful run, so callers get only the status code and the
' log entries.
Option Strict Off
Option Explicit On

Imports DataAccess

Namespace AlneRix

Partial Public Class CYVOVOOutRun
    ''' <summary>
    ''' Delineates catchments over a network of the simple-drain type, using sOutFName and
    ''' sSinksLayerName as output names; both must be free or the run is refused. The steps run in a
    ''' fixed order: read and type-check the network, open the optional barriers, decide the
    ''' license, initialize the environment, check the output names, then run
    ''' DataSelectors.DelineateCatchment. Returns 0 on success and 1 on every other path.
    ''' </summary>
    Public Function SDNDelineateCatchment(ByVal sNetworkName As String,
                             ByVal sOutFName As String,
                             ByVal sSinksLayerName As String,
                             Optional barriersLayerName As String = "") As Integer
        '
        ' Run the catchment delineation on a Simple drainage network
        Dim sFuncName As String = StringDecoder.Decode(71946)
        Dim sMsgTitle As String = StringDecoder.Decode(71989)
        Dim sFuncGroup As String = StringDecoder.Decode(2640)
        Dim bIsLimited As Boolean = False
        Dim bOuputLayerExists As Boolean = False
        Dim bariersLayer As DatasetHandle = Nothing

        Try

            ' The network is read before any dataset is opened, so a wrong network type refuses
            ' the run without touching the barriers layer.
            Dim dsNet As GalneVio.Network = GalneVio.NetworkStore.ReadNetwork(sNetworkName)

            ' Only the simple-drain type is accepted. Any other type logs a message and returns 1
            ' before the license is looked at, so a wrong type is reported even when the license
            ' would also refuse.
            If dsNet.Params.NetworkType <> GalneVio.NetworkType.NetTypeSimpleDrain Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(71433) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            ' Get input barriers if needed
            '
            ' An empty barriers name means no barriers. The handle then stays Nothing and is
            ' passed on as Nothing to the delineation.
            If barriersLayerName <> "" Then
                ' A barriers layer that cannot be opened refuses the whole run rather than running
                ' without barriers; the Finally block still runs on this early return.
                bariersLayer = DatasetHandle.OpenDataset(barriersLayerName, "")
                If bariersLayer Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(70649) & NativeMethods.GetNewLine(), sFuncName, False)
                    Return 1
                End If
                ' The barriers layer must report the dataset type whose key is decoded here. The
                ' same key is required of the points layer in ServiceArea and of the inputs of
                ' BufferPointsNoOverlaps and ClusterPointsKMeans.
                If DatasetKind.GetDatasetType(bariersLayer) <> StringDecoder.Decode(324) Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(3411) & NativeMethods.GetNewLine(), sFuncName, False)
                    Return 1
                End If
            End If
            '
            ' Check run permissions
            '
            Dim sMsg As String = String.Empty
            Dim bContinue As Boolean
            Dim bLicenseWarned As Boolean
            Dim nVertices As Long
            ' The license block only sets bContinue, and sets sMsg when it refuses; nothing
            ' returns here. A refusal therefore still passes through environment setup and is
            ' reported by the lines under "Can't run" at the end.
            LicenseChecker.RefreshLicense()
            ' The first of the three counts weighs double, and only an exact weighted total of 10
            ' moves on to the level check. For example, counts of 3, 2 and 2 give 6 + 2 + 2 = 10
            ' and pass, while 3, 2 and 3 give 11 and refuse with the message set below.
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseWarned = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMsg = StringDecoder.Decode(55714)
                bContinue = False
            Else
                ' Below the full license level, the run needs the extension and a network of at
                ' most 100 vertices. A full license skips the size check entirely.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        nVertices = dsNet.Vertices.Count()
                        ' The limit is strict: 100 vertices still run and 101 are refused. This
                        ' refusal has its own message, distinct from the one used when the
                        ' extension is missing.
                        If nVertices > 100 Then
                            sMsg = StringDecoder.Decode(70720)
                            bContinue = False
                        Else
                            bContinue = True
                        End If
                    Else
                        sMsg = StringDecoder.Decode(55866)
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If

            Dim bStop As Boolean
            ' Environment setup happens on every path that got this far, refused runs included,
            ' and here it comes before the output-name check.
            bStop = EnvironmentSetup.InitializeEnvironment()
            bStop = EnvironmentSetup.InitializeEnvironment()
            ' when running, check that output layers don't exist
            If bContinue Then
                ' VB's Or evaluates both calls, so both names are looked up even when the first is
                ' already taken. Either name in use refuses the run with the same message.
                If DatasetHandle.OutputExists(sOutFName) Or DatasetHandle.OutputExists(sSinksLayerName) Then
                    sMsg = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If

            If bContinue Then
                ' The start message is logged only once every check has passed, so its presence in
                ' the log marks a run that actually reached the worker.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
                ' The barriers handle may be Nothing here. A Nothing result is the only failure
                ' signal read from the worker; an exception from it goes to the Catch block
                ' instead.
                Dim raster_out As DatasetHandle _
                    = DataSelectors.DelineateCatchment(dsNet, sOutFName, sSinksLayerName, bariersLayer)
                ' The output is not passed back to the caller, so both its layer and then its
                ' dataset are disposed here before the run is reported as successful.
                If Not raster_out Is Nothing Then
                    ' close output
                    raster_out.ActiveLayer.Dispose()
                    raster_out.Dataset.Dispose()
                    ' report run
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sNetworkName, sOutFName, True, "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script
                    Return 0
                End If
                ' Failure in processing
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sNetworkName, sOutFName, False, "", "")
                ' A processing failure is logged through WriteTransactionLogEntry as an unsuccessful run. The
                ' refusals above never reach WriteTransactionLogEntry, so only runs that actually started
                ' appear there.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
                ' The failure line above appends sMsg, which is still empty at this point because
                ' no branch that lets the run through assigns it. The logged failure therefore
                ' carries only its prefix.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script
                Return 1
            End If

            ' Can't run
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script
            Return 1

        Catch ex As Exception
            ' Any exception, including one from reading the network, is shown and becomes return
            ' code 1. No run is reported through WriteTransactionLogEntry on this path.
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ' ReleaseDataset receives the barriers handle on every exit path, including the early
            ' returns. It receives Nothing when no barriers name was given or the open failed.
            ReleaseDataset(bariersLayer)
        End Try

    End Function

    ''' <summary>
    ''' Computes service areas over a network of the road type for the points in pointsLayerName,
    ''' writing sOutFName. tolerance, the cutoff cost and field, the optional barriers with their
    ''' direction field, and bAddUnreachedAreas all go unchanged to
    ''' OdMatrixSelectors.ServiceAreaCenters. This function validates only the network type, the two
    ''' layer types and the output name; cutoffCosts is 1.0E+09 when the caller gives none.
    ''' </summary>
    Public Function ServiceArea(ByVal sNetworkName As String,
                                ByVal pointsLayerName As String,
                                ByVal sOutFName As String,
                                ByVal tolerance As Double,
                                Optional barriersLayerName As String = "",
                                Optional barriersDirectionField As String = "",
                                Optional cutoffCosts As Double = 1.0E+09,
                                Optional cutoffFieldName As String = "",
                                Optional bAddUnreachedAreas As Boolean = False) As Integer

        Dim sFuncName As String = StringDecoder.Decode(72028)
        Dim sMsgTitle As String = StringDecoder.Decode(72051)
        Dim sFuncGroup As String = StringDecoder.Decode(2640)
        Dim bIsLimited As Boolean = False
        Dim bOuputLayerExists As Boolean = False
        ' Both handles start as Nothing so the Finally block can pass them to ReleaseDataset even
        ' when the function returns before opening them.
        Dim pointsLayer As DatasetHandle = Nothing
        Dim bariersLayer As DatasetHandle = Nothing

        Try

            Dim dsNet As GalneVio.Network = GalneVio.NetworkStore.ReadNetwork(sNetworkName)

            ' Only the road network type is accepted, and this is checked before any layer is
            ' opened.
            If dsNet.Params.NetworkType <> GalneVio.NetworkType.NetTypeRoad Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(70586) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            '
            ' Open inputs
            '
            ' Open input points
            pointsLayer _
                 = DatasetHandle.OpenDataset(pointsLayerName, "")
            ' Points are required, unlike the barriers below. A points layer that cannot be opened
            ' ends the run with return code 1 before the license is checked.
            If pointsLayer Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            ' The points layer is checked against the same dataset type key as the barriers layer,
            ' and both mismatches log the same message.
            If DatasetKind.GetDatasetType(pointsLayer) <> StringDecoder.Decode(324) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3411) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            '
            ' Get input barriers if needed
            '
            ' Barriers are optional. barriersDirectionField is passed on even when no barriers
            ' layer is opened.
            If barriersLayerName <> "" Then
                bariersLayer = DatasetHandle.OpenDataset(barriersLayerName, "")
                If bariersLayer Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(70649) & NativeMethods.GetNewLine(), sFuncName, False)
                    Return 1
                End If
                If DatasetKind.GetDatasetType(bariersLayer) <> StringDecoder.Decode(324) Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(3411) & NativeMethods.GetNewLine(), sFuncName, False)
                    Return 1
                End If
            End If
            '
            ' Check run can run
            '
            Dim sMsg As String = String.Empty
            Dim bContinue As Boolean
            Dim bLicenseWarned As Boolean
            Dim nVertices As Long
            ' The license decision matches SDNDelineateCatchment: the weighted count must total
            ' 10, a full license runs freely, and an extension-only license is limited by size.
            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseWarned = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMsg = StringDecoder.Decode(55714)
                bContinue = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The size limit counts network vertices, not input points. A road network
                        ' of 150 vertices is refused under an extension-only license however few
                        ' points are given.
                        nVertices = dsNet.Vertices.Count()
                        If nVertices > 100 Then
                            sMsg = StringDecoder.Decode(70720)
                            bContinue = False
                        Else
                            bContinue = True
                        End If
                    Else
                        sMsg = StringDecoder.Decode(55866)
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If

            Dim bStop As Boolean
            ' Environment setup runs here on refused and allowed runs alike, before the
            ' output-name check.
            bStop = EnvironmentSetup.InitializeEnvironment()
            bStop = EnvironmentSetup.InitializeEnvironment()
            ' when running, check that output layers don't exist
            If bContinue Then
                ' Only sOutFName is checked, since it is the only output name this function takes.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMsg = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If

            If bContinue Then
                ' Do the model run
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
                ' A Nothing result marks a processing failure. An exception thrown by the worker
                ' skips the transaction entry and goes straight to the Catch block.
                Dim serviceAreaCenters As DatasetHandle _
                        = OdMatrixSelectors.ServiceAreaCenters(dsNet, sOutFName, pointsLayer, tolerance,
                                                                cutoffCosts, cutoffFieldName,
                                                                bariersLayer, barriersDirectionField, bAddUnreachedAreas)
                ' The output handle is not returned, so its layer and then its dataset are
                ' disposed before the success is logged.
                If Not serviceAreaCenters Is Nothing Then
                    ' close output
                    serviceAreaCenters.ActiveLayer.Dispose()
                    serviceAreaCenters.Dataset.Dispose()
                    ' report run
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sNetworkName, sOutFName, True, "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script
                    Return 0
                End If
                ' Failure in processing
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sNetworkName, sOutFName, False, "", "")
                ' sMsg is empty whenever the run got this far, because no branch that sets
                ' bContinue to True assigns it, so this line logs only the prefix.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script
                Return 1
            End If

            ' Can't run
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script
            ' Refusals from the license or output checks end here, with sMsg naming the failed
            ' check; unlike a processing failure, no transaction entry is written.
            Return 1

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ' Both input handles go to ReleaseDataset on every exit path, each one Nothing if it
            ' was never opened.
            ReleaseDataset(pointsLayer)
            ReleaseDataset(bariersLayer)
        End Try

    End Function

    ''' <summary>
    ''' Passes a polygon input to GeoprocessingTools2.PolygonOuterBoundary and writes its result
    ''' under sOutFName. Unlike the network functions, it has no size limit: a non-full license with
    ''' the extension runs on any input. Environment setup here follows the output check instead of
    ''' preceding it.
    ''' </summary>
    Public Function PolygonOuterBoundaries(ByVal sInDatasetName As String,
                                           ByVal sOutFName As String) As Integer

        Dim sFuncName As String = StringDecoder.Decode(2595)
        Dim sMsgTitle As String = StringDecoder.Decode(72076)
        Dim sFuncGroup As String = StringDecoder.Decode(30222)
        Dim bContinue As Boolean
        Dim sMsg As String = String.Empty
        ' ds starts as Nothing so the Finally block can hand it to ReleaseDataset on any exit,
        ' including the failed open just below.
        Dim ds As DatasetHandle = Nothing

        Try
            Dim bStop As Boolean
            Dim bLicenseWarned As Boolean
            Dim polygonOut As DatasetHandle
            '
            ' Open input layer
            '
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            ' The input must match the dataset type key shared with BufferPolygonsNoOverlaps.
            ' Polylines and points are checked against different keys, with different mismatch
            ' messages.
            If DatasetKind.GetDatasetType(ds) <> StringDecoder.Decode(790) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(2508) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            '
            ' Check run permissions
            '
            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseWarned = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMsg = StringDecoder.Decode(55714)
                bContinue = False
            Else
                ' sMsg gets the limited-license text before HasExtension decides. It is therefore
                ' filled both when the run is refused and when the extension lets it go ahead.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sMsg = StringDecoder.Decode(55866)
                    If LicenseState.HasExtension Then
                        bContinue = True
                    Else
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If
            ' when running, check that output layers don't exist
            If bContinue Then
                ' The output check runs only when the license allowed the run, so a license
                ' refusal keeps its own message instead of the output-exists one.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMsg = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If
            ' Environment setup comes after both checks here and runs whether or not the run was
            ' allowed.
            bStop = EnvironmentSetup.InitializeEnvironment()
            bStop = EnvironmentSetup.InitializeEnvironment()
            '
            ' Now can run
            '
            If bContinue Then

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)

                ' Do the model run
                polygonOut = GeoprocessingTools2.PolygonOuterBoundary(ds, sOutFName, False)

                ' The output handle is not returned, so its layer and then its dataset are
                ' disposed before the run is reported.
                If Not polygonOut Is Nothing Then
                    ' close output polygon
                    polygonOut.ActiveLayer.Dispose()
                    polygonOut.Dataset.Dispose()
                    ' report run
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, True, "", "")

                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)

                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

                    Return 0
                End If
                ' Failure in processing
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, False, "", "")

                ' Under an extension-only license, sMsg still holds the limited-license text set
                ' above, so a processing failure logs that text after the prefix. Under a full
                ' license it is empty.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

                Return 1
            End If
            '
            ' Can't run
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

            ' A license or output refusal ends here; no transaction entry is written for it.
            Return 1

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ' ds goes to ReleaseDataset on every exit path, Nothing if the open failed.
            ReleaseDataset(ds)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same flow as PolygonOuterBoundaries on a polygon input, with
    ''' GeoprocessingTools2.BufferPolygonsNoOverlaps as the worker. dBufferDist, sPolygonIDField,
    ''' bMerge and sPrecision are passed through unchanged and none is range-checked here, so a zero
    ''' or negative distance reaches the worker as given. sPrecision defaults to "NORMAL" in upper
    ''' case.
    ''' </summary>
    Public Function BufferPolygonsNoOverlaps(ByVal sInDatasetName As String,
                                             ByVal sOutFName As String,
                                             ByVal dBufferDist As Double,
                                             ByVal sPolygonIDField As String,
                                             ByVal bMerge As Boolean,
                                             Optional ByVal sPrecision As String = "NORMAL") As Integer

        Dim sFuncName As String = StringDecoder.Decode(72127)
        Dim sMsgTitle As String = StringDecoder.Decode(72176)
        Dim sFuncGroup As String = StringDecoder.Decode(30222)
        Dim bContinue As Boolean
        Dim sMsg As String = String.Empty
        ' ds starts as Nothing so the Finally block can hand it to ReleaseDataset on any exit.
        Dim ds As DatasetHandle = Nothing

        Try
            Dim bStop As Boolean
            Dim bLicenseWarned As Boolean
            Dim polygonOut As DatasetHandle
            '
            ' Open input layer
            '
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            ' Polygon input is required, using the same type key and mismatch message as
            ' PolygonOuterBoundaries.
            If DatasetKind.GetDatasetType(ds) <> StringDecoder.Decode(790) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(2508) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            '
            ' Check run permissions
            '
            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseWarned = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMsg = StringDecoder.Decode(55714)
                bContinue = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    ' As in PolygonOuterBoundaries, an extension-only license runs on any input
                    ' size, and sMsg keeps the limited-license text even when the run is allowed.
                    sMsg = StringDecoder.Decode(55866)
                    If LicenseState.HasExtension Then
                        bContinue = True
                    Else
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If
            ' when running, check that output layers don't exist
            If bContinue Then
                ' Only sOutFName is checked; a taken name refuses the run before the worker is
                ' reached.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMsg = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If
            ' Environment setup follows both checks and runs on refused and allowed runs alike.
            bStop = EnvironmentSetup.InitializeEnvironment()
            bStop = EnvironmentSetup.InitializeEnvironment()
            '
            ' Now can run
            '
            If bContinue Then

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)

                ' Do the model run
                polygonOut = GeoprocessingTools2.BufferPolygonsNoOverlaps(ds, sOutFName, dBufferDist, sPolygonIDField, bMerge, sPrecision)

                ' The output handle is disposed, layer first and then dataset, because only the
                ' return code reaches the caller.
                If Not polygonOut Is Nothing Then
                    ' close output polygon
                    polygonOut.ActiveLayer.Dispose()
                    polygonOut.Dataset.Dispose()
                    ' report run
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, True, "", "")

                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)

                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

                    Return 0
                End If
                ' Failure in processing
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, False, "", "")

                ' sMsg here is empty under a full license and holds the limited-license text under
                ' an extension-only one.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

                Return 1
            End If
            '
            ' Can't run
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

            ' A license or output refusal ends here, logged but with no transaction entry.
            Return 1

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ReleaseDataset(ds)
        End Try

    End Function

    ''' <summary>
    ''' Passes a polyline input to GeoprocessingTools2.BufferPolylinesNoOverlaps. dBufferDist and
    ''' sBufferField are both optional and passed on as given; when neither is set, the worker
    ''' receives 0.0 and an empty name. sPrecision defaults to "normal" in lower case, unlike the
    ''' polygon variant's "NORMAL".
    ''' </summary>
    Public Function BufferPolylinesNoOverlaps(ByVal sInDatasetName As String,
                                              ByVal sOutFName As String,
                                              ByVal sPolylineIDField As String,
                                              Optional ByVal dBufferDist As Double = 0.0,
                                              Optional ByVal sBufferField As String = "",
                                              Optional ByVal sPrecision As String = "normal") As Integer

        Dim sFuncName As String = StringDecoder.Decode(72259)
        Dim sMsgTitle As String = StringDecoder.Decode(72310)
        Dim sFuncGroup As String = StringDecoder.Decode(30222)
        Dim bContinue As Boolean
        Dim sMsg As String = String.Empty
        ' ds starts as Nothing so the Finally block can hand it to ReleaseDataset on any exit.
        Dim ds As DatasetHandle = Nothing

        Try
            Dim bStop As Boolean
            Dim bLicenseWarned As Boolean
            Dim polygonOut As DatasetHandle
            '
            ' Open input layer
            '
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            ' This type key is used only by this function, and its mismatch message differs from
            ' the polygon and point ones.
            If DatasetKind.GetDatasetType(ds) <> StringDecoder.Decode(773) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3205) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            '
            ' Check run permissions
            '
            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseWarned = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMsg = StringDecoder.Decode(55714)
                bContinue = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    ' sMsg is set before HasExtension decides, so it also survives into a run that
                    ' the extension allows.
                    sMsg = StringDecoder.Decode(55866)
                    If LicenseState.HasExtension Then
                        bContinue = True
                    Else
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If
            ' when running, check that output layers don't exist
            If bContinue Then
                ' Only sOutFName is checked before the run.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMsg = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If
            ' Environment setup follows both checks, whether or not the run was allowed.
            bStop = EnvironmentSetup.InitializeEnvironment()
            bStop = EnvironmentSetup.InitializeEnvironment()
            '
            ' Now can run
            '
            If bContinue Then

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)

                ' Do the model run
                polygonOut = GeoprocessingTools2.BufferPolylinesNoOverlaps(ds, sOutFName, sPolylineIDField, dBufferDist, sBufferField, sPrecision)

                ' Despite the variable name, this is the polyline worker's output; it is disposed
                ' here because only the return code goes back.
                If Not polygonOut Is Nothing Then
                    ' close output polygon
                    polygonOut.ActiveLayer.Dispose()
                    polygonOut.Dataset.Dispose()
                    ' report run
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, True, "", "")

                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)

                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

                    Return 0
                End If
                ' Failure in processing
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, False, "", "")

                ' sMsg is empty under a full license and holds the limited-license text under an
                ' extension-only one.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

                Return 1
            End If
            '
            ' Can't run
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

            ' A license or output refusal ends here, with no transaction entry.
            Return 1

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ReleaseDataset(ds)
        End Try

    End Function

    ''' <summary>
    ''' Follows the same flow on a point input, with GeoprocessingTools2.BufferPointsNoOverlaps as
    ''' the worker; dBufferDist is the only setting it passes. Unlike ClusterPointsKMeans, it sets
    ''' no feature limit under an extension-only license.
    ''' </summary>
    Public Function BufferPointsNoOverlaps(ByVal sInDatasetName As String,
                                              ByVal sOutFName As String,
                                              ByVal dBufferDist As Double) As Integer

        Dim sFuncName As String = StringDecoder.Decode(72389)
        Dim sMsgTitle As String = StringDecoder.Decode(72434)
        Dim sFuncGroup As String = StringDecoder.Decode(30222)
        Dim bContinue As Boolean
        Dim sMsg As String = String.Empty
        ' ds starts as Nothing so the Finally block can hand it to ReleaseDataset on any exit.
        Dim ds As DatasetHandle = Nothing

        Try
            Dim bStop As Boolean
            Dim bLicenseWarned As Boolean
            Dim polygonOut As DatasetHandle
            '
            ' Open input layer
            '
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            ' Point input is checked against the same type key as the points and barriers layers
            ' of the network functions.
            If DatasetKind.GetDatasetType(ds) <> StringDecoder.Decode(324) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3411) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            '
            ' Check run permissions
            '
            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseWarned = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMsg = StringDecoder.Decode(55714)
                bContinue = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    ' sMsg gets the limited-license text before the extension check, so it is
                    ' present on both outcomes.
                    sMsg = StringDecoder.Decode(55866)
                    If LicenseState.HasExtension Then
                        bContinue = True
                    Else
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If
            ' when running, check that output layers don't exist
            If bContinue Then
                ' Only sOutFName is checked before the run.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMsg = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    bContinue = True
                End If
            End If
            ' Environment setup follows both checks on refused and allowed runs alike.
            bStop = EnvironmentSetup.InitializeEnvironment()
            bStop = EnvironmentSetup.InitializeEnvironment()
            '
            ' Now can run
            '
            If bContinue Then

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)

                ' Do the model run
                polygonOut = GeoprocessingTools2.BufferPointsNoOverlaps(ds, sOutFName, dBufferDist)

                ' The output handle is disposed, layer first and then dataset, before the run is
                ' reported.
                If Not polygonOut Is Nothing Then
                    ' close output polygon
                    polygonOut.ActiveLayer.Dispose()
                    polygonOut.Dataset.Dispose()
                    ' report run
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, True, "", "")

                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)

                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

                    Return 0
                End If
                ' Failure in processing
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, False, "", "")

                ' sMsg here is empty under a full license and holds the limited-license text under
                ' an extension-only one.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

                Return 1
            End If
            '
            ' Can't run
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

            ' A license or output refusal ends here, with no transaction entry.
            Return 1

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ReleaseDataset(ds)
        End Try

    End Function

    ''' <summary>
    ''' Passes a point input to KeyValueSelectors.PointsKMeansClusters with iNumClusters, writing
    ''' sOutFName and, when sOutCentersLayer is not blank, a second output. It combines a point
    ''' input like BufferPointsNoOverlaps with a 100-item limit under an extension-only license like
    ''' the network functions. iNumClusters is not checked here.
    ''' </summary>
    Public Function ClusterPointsKMeans(ByVal sInDatasetName As String,
                                        ByVal sOutFName As String,
                                        ByVal iNumClusters As Integer,
                                        Optional ByVal sOutCentersLayer As String = "") As Integer

        Dim sFuncName As String = StringDecoder.Decode(72523)
        Dim sMsgTitle As String = StringDecoder.Decode(72562)
        Dim sFuncGroup As String = StringDecoder.Decode(2640)
        Dim bContinue As Boolean
        Dim sMsg As String = String.Empty
        ' ds starts as Nothing so the Finally block can hand it to ReleaseDataset on any exit.
        Dim ds As DatasetHandle = Nothing

        Try
            Dim bStop As Boolean
            Dim bLicenseWarned As Boolean
            Dim nPoints As Long
            Dim clustersOut As DatasetHandle
            '
            ' Open input layer
            '
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                ' The open-failure and type-mismatch messages here differ from those of the other
                ' point functions, though the type key checked is the same.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            If DatasetKind.GetDatasetType(ds) <> StringDecoder.Decode(324) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(58043) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            '
            ' Check run permissions
            '
            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseWarned = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMsg = StringDecoder.Decode(55714)
                bContinue = False
            Else
                ' A full license runs on any input. An extension-only license counts the input's
                ' features, and no extension refuses outright.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        nPoints = ds.ActiveLayer.GetFeatureCount(1)
                        ' The limit is strict: 100 features run, and 101 are refused with a
                        ' message of their own, distinct from the vertex message of the network
                        ' functions.
                        If nPoints > 100 Then
                            sMsg = StringDecoder.Decode(55755)
                            bContinue = False
                        Else
                            bContinue = True
                        End If
                    Else
                        sMsg = StringDecoder.Decode(55866)
                        bContinue = False
                    End If
                Else
                    bContinue = True
                End If
            End If
            ' when running, check that output layers don't exist
            If bContinue Then
                ' The main output is checked first, so a taken sOutFName refuses the run without
                ' looking at the centers layer.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMsg = StringDecoder.Decode(55887)
                    bContinue = False
                Else
                    ' The centers output is optional. A name that is empty or only spaces, such as
                    ' "  ", trims to length 0 and skips the check, and the untrimmed value is
                    ' still passed to the worker.
                    If Len(Trim(sOutCentersLayer)) > 0 Then
                        If DatasetHandle.OutputExists(sOutCentersLayer) Then
                            sMsg = StringDecoder.Decode(55887)
                            bContinue = False
                        Else
                            bContinue = True
                        End If
                    Else
                        bContinue = True
                    End If
                End If
            End If
            ' Environment setup follows both checks and runs whether or not the run was allowed.
            bStop = EnvironmentSetup.InitializeEnvironment()
            bStop = EnvironmentSetup.InitializeEnvironment()
            '
            ' Now can run
            '
            If bContinue Then

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)

                ' Do the model run
                clustersOut = KeyValueSelectors.PointsKMeansClusters(ds, sOutFName, iNumClusters, sOutCentersLayer)

                If Not clustersOut Is Nothing Then
                    ' close output layer
                    clustersOut.ActiveLayer.Dispose()
                    clustersOut.Dataset.Dispose()
                    ' report run
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, True, "", "")

                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)

                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

                    Return 0
                End If
                ' Failure in processing
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, False, "", "")

                ' sMsg is empty on this path, because no branch that lets the run through assigns
                ' it, so the failure line logs only its prefix.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

                Return 1
            End If
            '
            ' Can't run
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script

            ' A license or output refusal ends here, with no transaction entry.
            Return 1

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ' ds goes to ReleaseDataset on every exit path, Nothing if the open failed.
            ReleaseDataset(ds)
        End Try

    End Function

End Class

End Namespace
