' Runs seven polygon geoprocessing jobs through one shared sequence. Each job opens the named
' input dataset and checks its dataset type. It then applies a licence gate, with a feature-count
' cap under a partial licence, and refuses an output name that OutputExists reports. Only then
' does it call one geoprocessing routine and log the outcome. Every public function returns 0 only
' when the routine hands back an output dataset, and 1 on refusal, tool failure or exception.
' Messages go to a per-job log named from the resources, and each tool run, whether it succeeds or
' fails, also gets a transaction log entry. Each Finally block releases the input handle, so it is
' freed on every exit path, including the early returns.
Namespace AlneRix
Partial Public Class CYVOVOOutRun
    ''' <summary>
    ''' Cleans a polygon-set dataset into sOutFName and reports the outcome as an integer: 0 means
    ''' an output dataset came back, and 1 means anything else. dFuzzy, sOverlapsName and sSortField
    ''' are not checked here and go straight to CleanPolygonsV3. The two optional names default to
    ''' empty strings.
    ''' </summary>
    Public Function CleanPolygons(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                  ByVal dFuzzy As Double, Optional sOverlapsName As String = "", Optional sSortField As String = "") As Integer

        ' The resource-supplied log file name receives this job's messages from the type checks
        ' onward, including the exception text in the Catch block.
        Dim sProcessInfoLogFName As String = My.Resources.LogCleanPgns
        Dim sSubProcessName As String = My.Resources.CapCleanPgns
        Dim sAnalysisLogFName As String = "PolygonAnalysis.log"
        Dim bReady As Boolean
        Dim bLoadedFollowDirection As Boolean = False
        Dim bLogInitialized As Boolean = False
        ' Declared before Try and set to Nothing so that the Finally block can see the handle
        ' whether or not OpenDataset ever ran or succeeded.
        Dim pInDataset As DataAccess.DatasetHandle = Nothing

        Try

            Dim sMsg As String
            Dim bConfigLoaded As Boolean
            Dim rslt As Boolean
            Dim nFeatCnt As Long
            Dim pOutDataset As DataAccess.DatasetHandle

            ' Only the refusal branches below assign sMsg. When the tool itself runs and returns
            ' Nothing, sMsg is still empty, so that failure log line carries just the msgFail
            ' text.
            sMsg = String.Empty

            ' Every later step works on this one handle: the type test, the feature count and the
            ' tool call. Opening happens first so that a bad name fails before any licence work.
            pInDataset = DataAccess.DatasetHandle.OpenDataset(sInDatasetName, "")
            ' An input that cannot be opened ends the job with 1 at once. The native last-error
            ' text is appended to the resource message, and no start, failure or end-of-process
            ' entry is written.
            If pInDataset Is Nothing Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrCantOpenDatasetInProcess & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            ' Only the PolygonSet type is accepted here. Any other type returns 1 before the
            ' licence is refreshed or the feature count taken.
            If Not DataAccess.DatasetKind.GetDatasetType(pInDataset) = DataAccess.RtnDatasetType.Dataset_Type_PolygonSet Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrPolygonDataset & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            'Check on the feature count.  If we dont have advanced yet, then limit to 100 featcn
            DataAccess.LicenseChecker.RefreshLicense()
            ' The three CountBuffer results are combined with the first one doubled. Only a total
            ' of exactly 10 lets the job go on to the licence-level checks, and any other total
            ' refuses it with ErrNotLicensed.
            If Not (2 * DataAccess.LookupTables.CountBuffer(5) + DataAccess.LookupTables.CountBuffer(2) + DataAccess.LookupTables.CountBuffer(9)) = 10 Then
                ' On this branch the job is refused whatever ReportLicenseProblem reports.
                rslt = DataAccess.LicenseChecker.ReportLicenseProblem("Level II")
                ' The refusal text is kept in sMsg so that the single failure log line further
                ' down can append it to msgFail.
                sMsg = My.Resources.ErrNotLicensed
                bReady = False
            Else
                ' Without a full licence level, the job can still run, but only when the extension
                ' is present and the input is small enough.
                If Not DataAccess.LicenseState.IsFullLicense(DataAccess.LicenseState.GetLicenseLevel()) Then
                    If DataAccess.LicenseState.HasExtension Then
                        ' Features are counted only on this partial-licence branch, so a full
                        ' licence never pays for a count. The value is read from the input's
                        ' active layer.
                        nFeatCnt = pInDataset.ActiveLayer.GetFeatureCount(1)
                        ' The cap is inclusive. An input with 100 features runs, and one with 101
                        ' is refused with ErrNotLicensedFeatCnt.
                        If nFeatCnt > 100 Then
                            sMsg = My.Resources.ErrNotLicensedFeatCnt
                            bReady = False
                        Else
                            bReady = True
                        End If
                    Else
                        ' Without the extension, a partial licence refuses the job whatever the
                        ' feature count, and the message asks for a check-out first.
                        sMsg = My.Resources.ErrCapCheckOutFirst
                        bReady = False
                    End If
                Else
                    ' A full licence level skips the feature count entirely, so there is no size
                    ' limit on this path.
                    bReady = True
                End If
            End If

            ' This runs only after the licence passed, so a licence refusal message is never
            ' replaced by the output check. An output name that OutputExists reports is
            ' refused.
            If bReady = True Then
                Dim sMsg2 As String
                sMsg2 = sOutFName
                ' When OutputExists reports the name, ErrOutXGDB replaces the still-empty message
                ' and the tool is never called with that name.
                If DataAccess.DatasetHandle.OutputExists(sMsg2) Then
                    sMsg = My.Resources.ErrOutXGDB
                    bReady = False
                Else
                    bReady = True
                End If
            End If
            ' This runs whether or not bReady is set, so the environment is initialized even for
            ' refused jobs. Its Boolean result is stored but never feeds into bReady or the return
            ' value.
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()

            If bReady Then
                ' The start-of-process line is written only for jobs that will actually call the
                ' tool. Refused jobs log just the failure and end lines.
                Dim pInit As Boolean = DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrStartProcess, sProcessInfoLogFName, True)

                ' The open input handle is passed, not its name, together with the fuzzy
                ' tolerance, the optional overlaps and sort-field names, and the caption resource.
                ' A Nothing result is the only failure signal this method checks.
                pOutDataset = DataAccess.GeoprocessingTools.CleanPolygonsV3(pInDataset, sOutFName, dFuzzy, sOverlapsName, sSortField, My.Resources.CapCleanPgns)
                If Not pOutDataset Is Nothing Then

                    ' The caller gets only the status code, never the output handle, so the
                    ' output's layer and dataset are disposed here, layer first, before the
                    ' logging.
                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()

                    ' The transaction entry records the input and output names with True for a
                    ' produced output. The two trailing arguments are always empty in this file.
                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, True, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgSuccess, sProcessInfoLogFName, True)
                    ' The end-of-process line is passed an empty file name and False, unlike the
                    ' per-job lines above, which name sProcessInfoLogFName and pass True.
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 0
                Else
                    ' A tool that returns Nothing still gets a transaction entry, marked False, so
                    ' tool failures are recorded while pre-run refusals are not.
                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, False, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 1
                End If
            Else
                ' This is the refusal path for a licence or output-name problem. sMsg holds the
                ' reason, and no transaction entry is written because the tool never ran.
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                Return 1
            End If
        Catch ex As Exception
            ' Any exception from the steps above ends here. The exception message is logged with
            ' the native last-error text appended, and 1 is returned.
            DataAccess.GeneralConstants.WriteToLogFile(ex.Message & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, True)
            Return 1
        Finally
            ' Finally runs after each Return in the Try and Catch blocks, so the input handle is
            ' released on success, refusal, early type failures and exceptions alike.
            ReleaseDataset(pInDataset)
        End Try

    End Function
    ''' <summary>
    ''' Builds polygons from an arc-set dataset, optionally using a polygon-label dataset named by
    ''' sLabelDatasetName. It follows the same gate-then-run sequence as CleanPolygons, returning 0
    ''' when an output dataset comes back and 1 otherwise.
    ''' </summary>
    Public Function BuildPolygons(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                  ByVal dFuzzy As Double, Optional sLabelDatasetName As String = "") As Integer

        Dim sProcessInfoLogFName As String = My.Resources.LogBuildPgns
        Dim sSubProcessName As String = My.Resources.CapBuildPgns
        Dim sAnalysisLogFName As String = "PolygonAnalysis.log"
        Dim bReady As Boolean
        Dim bLoadedFollowDirection As Boolean = False
        Dim bLogInitialized As Boolean = False
        Dim pInDataset As DataAccess.DatasetHandle = Nothing
        ' Declared outside Try and set to Nothing so that Finally can release it when no label
        ' name was given or opening failed.
        Dim pLabelDataset As DataAccess.DatasetHandle = Nothing

        Try

            Dim sMsg As String
            Dim bConfigLoaded As Boolean
            Dim rslt As Boolean
            Dim nFeatCnt As Long
            Dim pOutDataset As DataAccess.DatasetHandle

            sMsg = String.Empty

            pInDataset = DataAccess.DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrCantOpenDatasetInProcess & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            ' Unlike the other jobs in this file, this one accepts only the ArcSet type. A polygon
            ' set is refused with ErrArcDataset.
            If Not DataAccess.DatasetKind.GetDatasetType(pInDataset) = DataAccess.RtnDatasetType.Dataset_Type_ArcSet Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrArcDataset & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            ' A label name that is empty or only spaces means no label dataset, and Nothing is
            ' later passed to the tool in its place.
            If Trim(sLabelDatasetName).Length = 0 Then
                pLabelDataset = Nothing
            Else

                ' If a non-blank label name cannot be opened, the handle stays Nothing and the job
                ' carries on without labels. That case writes no log line.
                pLabelDataset = DataAccess.DatasetHandle.OpenDataset(sLabelDatasetName, "")
                If Not pLabelDataset Is Nothing Then
                    ' A label dataset that opened but is not of the PolygonLabel type stops the
                    ' job with 1. The Finally block still releases both handles.
                    If Not DataAccess.DatasetKind.GetDatasetType(pLabelDataset) = DataAccess.RtnDatasetType.Dataset_Type_PolygonLabel Then
                        DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrLabelDataset & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                        Return 1
                    End If
                End If

            End If

            'Check on the feature count.  If we dont have advanced yet, then limit to 100 featcn
            DataAccess.LicenseChecker.RefreshLicense()
            ' This is the same weighted CountBuffer total as in CleanPolygons, where only exactly
            ' 10 passes. On a partial licence, the feature cap is measured on the arc input.
            If Not (2 * DataAccess.LookupTables.CountBuffer(5) + DataAccess.LookupTables.CountBuffer(2) + DataAccess.LookupTables.CountBuffer(9)) = 10 Then
                rslt = DataAccess.LicenseChecker.ReportLicenseProblem("Level II")
                sMsg = My.Resources.ErrNotLicensed
                bReady = False
            Else
                If Not DataAccess.LicenseState.IsFullLicense(DataAccess.LicenseState.GetLicenseLevel()) Then
                    If DataAccess.LicenseState.HasExtension Then
                        ' Here the count is taken from the arc dataset's active layer, so the
                        ' limit of 100 applies to arc features, not to the polygons produced.
                        nFeatCnt = pInDataset.ActiveLayer.GetFeatureCount(1)
                        If nFeatCnt > 100 Then
                            sMsg = My.Resources.ErrNotLicensedFeatCnt
                            bReady = False
                        Else
                            bReady = True
                        End If
                    Else
                        sMsg = My.Resources.ErrCapCheckOutFirst
                        bReady = False
                    End If
                Else
                    bReady = True
                End If
            End If

            ' The output-name check sits inside the ready test, so a licence refusal message is
            ' never overwritten by ErrOutXGDB.
            If bReady = True Then
                Dim sMsg2 As String
                sMsg2 = sOutFName
                If DataAccess.DatasetHandle.OutputExists(sMsg2) Then
                    sMsg = My.Resources.ErrOutXGDB
                    bReady = False
                Else
                    bReady = True
                End If
            End If
            ' Initialization happens here even when bReady is False, and its result changes
            ' neither the path nor the return code.
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()

            If bReady Then
                Dim pInit As Boolean = DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrStartProcess, sProcessInfoLogFName, True)

                ' The label handle goes in as given: Nothing when the name was blank or could not
                ' be opened. The tolerance, a fixed True and the caption follow it.
                pOutDataset = DataAccess.GeoprocessingTools.ConstructPolygons2(pInDataset, sOutFName, dFuzzy, pLabelDataset, True, My.Resources.CapBuildPgns)
                If Not pOutDataset Is Nothing Then

                    ' Only the output's layer and dataset are disposed here. The input and label
                    ' handles are left for the Finally block.
                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()

                    ' The transaction entry names only the arc input and the output; the label
                    ' dataset does not appear in it.
                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, True, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgSuccess, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 0
                Else
                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, False, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 1
                End If
            Else
                ' This is reached when a licence or output-name check refused the job. The reason
                ' in sMsg follows the msgFail text, and no transaction entry is written.
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                Return 1
            End If
        Catch ex As Exception
            ' Exceptions, including any thrown while opening the label dataset, are logged with
            ' the native error text, and 1 is returned.
            DataAccess.GeneralConstants.WriteToLogFile(ex.Message & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, True)
            Return 1
        Finally
            ReleaseDataset(pInDataset)
            ' Both handles are released on every exit. Here pLabelDataset is Nothing whenever no
            ' label name was given or it could not be opened.
            ReleaseDataset(pLabelDataset)
        End Try

    End Function
    ''' <summary>
    ''' Produces centerlines from a polygon set, using either the PolygonTools route or the
    ''' GeoprocessingTools route depending on bSingle. The width limits are passed through to the
    ''' tool, and the return value is 0 for a produced output and 1 otherwise.
    ''' </summary>
    Public Function CreateCenterlines(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sOption As String,
                                      ByVal dMaxWidth As Double, ByVal dMinWidth As Double, Optional bSingle As Boolean = False) As Integer

        Dim sProcessInfoLogFName As String = My.Resources.LogConvPgnToCntrln
        Dim sSubProcessName As String = My.Resources.capConvPgnToCntrln
        Dim sAnalysisLogFName As String = "PolygonAnalysis.log"
        Dim bReady As Boolean
        Dim bLoadedFollowDirection As Boolean = False
        Dim bLogInitialized As Boolean = False
        Dim pInDataset As DataAccess.DatasetHandle = Nothing

        Try

            Dim sMsg As String
            Dim bConfigLoaded As Boolean
            Dim rslt As Boolean
            Dim nFeatCnt As Long
            Dim pOutDataset As DataAccess.DatasetHandle

            sMsg = String.Empty

            pInDataset = DataAccess.DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrCantOpenDatasetInProcess & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            ' Only the PolygonSet type is accepted. Any other type returns 1 with
            ' ErrPolygonDataset before the licence checks.
            If Not DataAccess.DatasetKind.GetDatasetType(pInDataset) = DataAccess.RtnDatasetType.Dataset_Type_PolygonSet Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrPolygonDataset & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            'Check on the feature count.  If we dont have advanced yet, then limit to 100 featcn
            DataAccess.LicenseChecker.RefreshLicense()
            ' This is the same licence gate as the other jobs: the weighted CountBuffer total must
            ' be exactly 10, then the level and extension tests apply.
            If Not (2 * DataAccess.LookupTables.CountBuffer(5) + DataAccess.LookupTables.CountBuffer(2) + DataAccess.LookupTables.CountBuffer(9)) = 10 Then
                rslt = DataAccess.LicenseChecker.ReportLicenseProblem("Level II")
                sMsg = My.Resources.ErrNotLicensed
                bReady = False
            Else
                If Not DataAccess.LicenseState.IsFullLicense(DataAccess.LicenseState.GetLicenseLevel()) Then
                    If DataAccess.LicenseState.HasExtension Then
                        ' Counted only under a partial licence with the extension present. More
                        ' than 100 features refuses the job.
                        nFeatCnt = pInDataset.ActiveLayer.GetFeatureCount(1)
                        If nFeatCnt > 100 Then
                            sMsg = My.Resources.ErrNotLicensedFeatCnt
                            bReady = False
                        Else
                            bReady = True
                        End If
                    Else
                        sMsg = My.Resources.ErrCapCheckOutFirst
                        bReady = False
                    End If
                Else
                    bReady = True
                End If
            End If

            ' An existing output is only tested once the licence has passed, so a refused licence
            ' keeps its own message.
            If bReady = True Then
                Dim sMsg2 As String
                sMsg2 = sOutFName
                If DataAccess.DatasetHandle.OutputExists(sMsg2) Then
                    sMsg = My.Resources.ErrOutXGDB
                    bReady = False
                Else
                    bReady = True
                End If
            End If
            ' The environment is initialized regardless of bReady, and neither result is read
            ' afterwards.
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()

            If bReady Then
                ' The start line is written before the width notice, so the log shows the start
                ' entry first.
                Dim pInit As Boolean = DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrStartProcess, sProcessInfoLogFName, True)

                ' If either width is zero or negative, only a notice is logged. For example,
                ' dMinWidth 0 with dMaxWidth 5 logs the notice. The values themselves are passed
                ' on unchanged to whichever tool runs.
                If (dMinWidth <= 0.0 Or dMaxWidth <= 0.0) Then
                    pInit = DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrSettingDefaultWidths, sProcessInfoLogFName, True)
                End If

                ' bSingle chooses PolygonToCenterlineV3, which takes no sOption argument. The
                ' default False uses the GeoprocessingTools routine, which does take it.
                If bSingle Then
                    pOutDataset = DataAccess.PolygonTools.PolygonToCenterlineV3(pInDataset, sOutFName, dMaxWidth, dMinWidth)
                Else

                    ' sOption reaches only this route and is not checked or altered here.
                    pOutDataset = DataAccess.GeoprocessingTools.CreateCenterlines(pInDataset, sOutFName, dMaxWidth, dMinWidth, sOption)
                End If
                ' Either route signals failure only by returning Nothing, which leads to the False
                ' transaction entry and a return value of 1.
                If Not pOutDataset Is Nothing Then

                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()

                    ' On success the transaction entry records the input and output names with
                    ' True, before the success and end lines are written.
                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, True, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgSuccess, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 0
                Else
                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, False, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 1
                End If
            Else
                ' This is the refusal path. sMsg names the licence or output-name reason, and no
                ' tool ran.
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                Return 1
            End If
        Catch ex As Exception
            ' The exception message and the native last-error text are logged together, and the
            ' Finally block still releases the input.
            DataAccess.GeneralConstants.WriteToLogFile(ex.Message & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, True)
            Return 1
        Finally
            ReleaseDataset(pInDataset)
        End Try

    End Function
    ''' <summary>
    ''' Aggregates a polygon set using distance dDistance and an optional dMaxArea, which defaults
    ''' to 0. bSingle picks the PolygonTools route instead of the GeoprocessingTools route, and the
    ''' return value is 0 for a produced output and 1 otherwise.
    ''' </summary>
    Public Function AggregatePolygons(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dDistance As Double,
                                      Optional dMaxArea As Double = 0, Optional bSingle As Boolean = False) As Integer

        Dim sProcessInfoLogFName As String = My.Resources.LogAggrPgns
        Dim sSubProcessName As String = My.Resources.capAggrPgns
        Dim sAnalysisLogFName As String = "PolygonAnalysis.log"
        Dim bReady As Boolean
        Dim bLoadedFollowDirection As Boolean = False
        Dim bLogInitialized As Boolean = False
        Dim pInDataset As DataAccess.DatasetHandle = Nothing

        Try

            Dim sMsg As String
            Dim bConfigLoaded As Boolean
            Dim rslt As Boolean
            Dim nFeatCnt As Long
            Dim pOutDataset As DataAccess.DatasetHandle

            sMsg = String.Empty

            pInDataset = DataAccess.DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrCantOpenDatasetInProcess & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            ' Only the PolygonSet type is accepted, the same test used by the clean, centerline,
            ' densify and generalize jobs.
            If Not DataAccess.DatasetKind.GetDatasetType(pInDataset) = DataAccess.RtnDatasetType.Dataset_Type_PolygonSet Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrPolygonDataset & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            'Check on the feature count.  If we dont have advanced yet, then limit to 100 featcn
            DataAccess.LicenseChecker.RefreshLicense()
            ' This is the shared licence gate: only a weighted CountBuffer total of exactly 10
            ' continues to the level checks.
            If Not (2 * DataAccess.LookupTables.CountBuffer(5) + DataAccess.LookupTables.CountBuffer(2) + DataAccess.LookupTables.CountBuffer(9)) = 10 Then
                rslt = DataAccess.LicenseChecker.ReportLicenseProblem("Level II")
                sMsg = My.Resources.ErrNotLicensed
                bReady = False
            Else
                If Not DataAccess.LicenseState.IsFullLicense(DataAccess.LicenseState.GetLicenseLevel()) Then
                    If DataAccess.LicenseState.HasExtension Then
                        ' Under a partial licence with the extension, an input of up to 100
                        ' features runs, and more is refused.
                        nFeatCnt = pInDataset.ActiveLayer.GetFeatureCount(1)
                        If nFeatCnt > 100 Then
                            sMsg = My.Resources.ErrNotLicensedFeatCnt
                            bReady = False
                        Else
                            bReady = True
                        End If
                    Else
                        sMsg = My.Resources.ErrCapCheckOutFirst
                        bReady = False
                    End If
                Else
                    bReady = True
                End If
            End If

            If bReady = True Then
                Dim sMsg2 As String
                sMsg2 = sOutFName
                ' Output that OutputExists reports is refused.
                If DataAccess.DatasetHandle.OutputExists(sMsg2) Then
                    sMsg = My.Resources.ErrOutXGDB
                    bReady = False
                Else
                    bReady = True
                End If
            End If
            ' Both initialization calls run even when the job has been refused, and their result
            ' does not gate the tool call.
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()

            If bReady Then
                Dim pInit As Boolean = DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrStartProcess, sProcessInfoLogFName, True)

                ' A zero or negative distance only triggers a notice in the job log. dDistance is
                ' still passed unchanged, and dMaxArea is never checked here.
                If dDistance <= 0 Then
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrSettingDefaultDistances, sProcessInfoLogFName, True)
                End If

                ' With bSingle set, AggregatePolygonV3 runs. Otherwise the GeoprocessingTools
                ' routine runs. Both receive the same four arguments.
                If bSingle Then
                    pOutDataset = DataAccess.PolygonTools.AggregatePolygonV3(pInDataset, sOutFName, dDistance, dMaxArea)
                Else
                    pOutDataset = DataAccess.GeoprocessingTools.AggregatePolygons(pInDataset, sOutFName, dDistance, dMaxArea)
                End If
                ' A Nothing result from either route counts as failure and gets a False
                ' transaction entry.
                If Not pOutDataset Is Nothing Then

                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()

                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, True, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgSuccess, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 0
                Else
                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, False, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 1
                End If
            Else
                ' This is the refusal path for the licence or output-name checks. There is no
                ' transaction entry because no tool ran.
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                Return 1
            End If
        Catch ex As Exception
            DataAccess.GeneralConstants.WriteToLogFile(ex.Message & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, True)
            Return 1
        Finally
            ' The input handle is released on every exit. No other handle is opened in this job.
            ReleaseDataset(pInDataset)
        End Try

    End Function
    ''' <summary>
    ''' Builds a concave hull from the input dataset with distance dDistance. It follows the same
    ''' open, licence, output and run sequence, returning 0 for a produced output and 1 otherwise.
    ''' </summary>
    Public Function CreateConcaveHull(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dDistance As Double) As Integer

        Dim sProcessInfoLogFName As String = My.Resources.LogConcaveHull
        Dim sSubProcessName As String = My.Resources.capConcaveHull
        Dim sAnalysisLogFName As String = "PolygonAnalysis.log"
        Dim bReady As Boolean
        Dim bLoadedFollowDirection As Boolean = False
        Dim bLogInitialized As Boolean = False
        Dim pInDataset As DataAccess.DatasetHandle = Nothing

        Try

            Dim sMsg As String
            Dim bConfigLoaded As Boolean
            Dim rslt As Boolean
            Dim nFeatCnt As Long
            Dim pOutDataset As DataAccess.DatasetHandle

            sMsg = String.Empty

            pInDataset = DataAccess.DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrCantOpenDatasetInProcess & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            ' Unlike the other jobs, this one refuses only the Unknown type, so any recognised
            ' dataset type passes. The message logged for Unknown is still ErrPolygonDataset.
            If DataAccess.DatasetKind.GetDatasetType(pInDataset) = DataAccess.RtnDatasetType.Dataset_Type_Unknown Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrPolygonDataset & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            'Check on the feature count.  If we dont have advanced yet, then limit to 100 featcn
            DataAccess.LicenseChecker.RefreshLicense()
            ' This is the same licence gate as elsewhere: only a weighted CountBuffer total of
            ' exactly 10 continues.
            If Not (2 * DataAccess.LookupTables.CountBuffer(5) + DataAccess.LookupTables.CountBuffer(2) + DataAccess.LookupTables.CountBuffer(9)) = 10 Then
                rslt = DataAccess.LicenseChecker.ReportLicenseProblem("Level II")
                sMsg = My.Resources.ErrNotLicensed
                bReady = False
            Else
                If Not DataAccess.LicenseState.IsFullLicense(DataAccess.LicenseState.GetLicenseLevel()) Then
                    If DataAccess.LicenseState.HasExtension Then
                        ' The feature cap of 100 is measured on whatever dataset type passed the
                        ' check above.
                        nFeatCnt = pInDataset.ActiveLayer.GetFeatureCount(1)
                        If nFeatCnt > 100 Then
                            sMsg = My.Resources.ErrNotLicensedFeatCnt
                            bReady = False
                        Else
                            bReady = True
                        End If
                    Else
                        sMsg = My.Resources.ErrCapCheckOutFirst
                        bReady = False
                    End If
                Else
                    bReady = True
                End If
            End If

            ' The output name is checked only after the licence passes. An existing output refuses
            ' the job with ErrOutXGDB.
            If bReady = True Then
                Dim sMsg2 As String
                sMsg2 = sOutFName
                If DataAccess.DatasetHandle.OutputExists(sMsg2) Then
                    sMsg = My.Resources.ErrOutXGDB
                    bReady = False
                Else
                    bReady = True
                End If
            End If
            ' Initialization runs whether or not the job is ready.
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()

            If bReady Then
                Dim pInit As Boolean = DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrStartProcess, sProcessInfoLogFName, True)

                ' A zero or negative distance only logs a notice, and the value is still passed
                ' unchanged to CreateConcaveHull.
                If dDistance <= 0 Then
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrSettingDefaultDistances, sProcessInfoLogFName, True)
                End If

                ' There is a single route here, with no standalone option, unlike the aggregate,
                ' centerline, densify and generalize jobs.
                pOutDataset = DataAccess.GeoprocessingTools.CreateConcaveHull(pInDataset, sOutFName, dDistance)
                If Not pOutDataset Is Nothing Then

                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()

                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, True, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgSuccess, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 0
                Else
                    ' A failed hull run is recorded with False in the transaction log. sMsg is
                    ' empty at this point.
                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, False, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 1
                End If
            Else
                ' This is reached only through a licence or output-name refusal, with the reason
                ' held in sMsg.
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                Return 1
            End If
        Catch ex As Exception
            DataAccess.GeneralConstants.WriteToLogFile(ex.Message & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, True)
            Return 1
        Finally
            ' The input is released in Finally, including after the early returns for open and
            ' type failures.
            ReleaseDataset(pInDataset)
        End Try

    End Function
    ''' <summary>
    ''' Densifies a polygon set with tolerance dDensTol. bStandAlone picks the PolygonTools route
    ''' over the GeoprocessingTools route, and the return value is 0 for a produced output and 1
    ''' otherwise.
    ''' </summary>
    Public Function DensifyPolygons(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dDensTol As Double,
                                    Optional bStandAlone As Boolean = False) As Integer

        Dim sProcessInfoLogFName As String = My.Resources.LogDensifyPolygons
        Dim sSubProcessName As String = My.Resources.capDensifyPolygons
        Dim sAnalysisLogFName As String = "PolygonAnalysis.log"
        Dim bReady As Boolean
        Dim bLoadedFollowDirection As Boolean = False
        Dim bLogInitialized As Boolean = False
        Dim pInDataset As DataAccess.DatasetHandle = Nothing

        Try

            Dim sMsg As String
            Dim bConfigLoaded As Boolean
            Dim rslt As Boolean
            Dim nFeatCnt As Long
            Dim pOutDataset As DataAccess.DatasetHandle

            sMsg = String.Empty

            pInDataset = DataAccess.DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrCantOpenDatasetInProcess & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            ' Only the PolygonSet type is accepted. Other types return 1 before any licence work.
            If Not DataAccess.DatasetKind.GetDatasetType(pInDataset) = DataAccess.RtnDatasetType.Dataset_Type_PolygonSet Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrPolygonDataset & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            'Check on the feature count.  If we dont have advanced yet, then limit to 100 featcn
            DataAccess.LicenseChecker.RefreshLicense()
            ' This is the shared licence test, where only a weighted CountBuffer total of exactly
            ' 10 passes.
            If Not (2 * DataAccess.LookupTables.CountBuffer(5) + DataAccess.LookupTables.CountBuffer(2) + DataAccess.LookupTables.CountBuffer(9)) = 10 Then
                rslt = DataAccess.LicenseChecker.ReportLicenseProblem("Level II")
                sMsg = My.Resources.ErrNotLicensed
                bReady = False
            Else
                If Not DataAccess.LicenseState.IsFullLicense(DataAccess.LicenseState.GetLicenseLevel()) Then
                    If DataAccess.LicenseState.HasExtension Then
                        ' Counted only for a partial licence with the extension present. The limit
                        ' is 100 features inclusive.
                        nFeatCnt = pInDataset.ActiveLayer.GetFeatureCount(1)
                        If nFeatCnt > 100 Then
                            sMsg = My.Resources.ErrNotLicensedFeatCnt
                            bReady = False
                        Else
                            bReady = True
                        End If
                    Else
                        sMsg = My.Resources.ErrCapCheckOutFirst
                        bReady = False
                    End If
                Else
                    bReady = True
                End If
            End If

            ' This check is skipped when the licence already refused the job, so the licence
            ' message survives.
            If bReady = True Then
                Dim sMsg2 As String
                sMsg2 = sOutFName
                If DataAccess.DatasetHandle.OutputExists(sMsg2) Then
                    sMsg = My.Resources.ErrOutXGDB
                    bReady = False
                Else
                    bReady = True
                End If
            End If
            ' Environment initialization does not depend on bReady and does not influence it.
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()

            If bReady Then
                Dim pInit As Boolean = DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrStartProcess, sProcessInfoLogFName, True)


                ' Both routes receive dDensTol and a trailing False. GeneralizePolygons calls the
                ' same standalone routine with True instead.
                If bStandAlone Then
                    pOutDataset = DataAccess.PolygonTools.DensifyPolygonsV3(pInDataset, sOutFName, dDensTol, False)
                Else
                    pOutDataset = DataAccess.GeoprocessingTools.DensifyPolygons(pInDataset, sOutFName, dDensTol, False)
                End If
                ' Failure is only a Nothing result, and it is recorded with a False transaction
                ' entry.
                If Not pOutDataset Is Nothing Then

                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()

                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, True, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgSuccess, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 0
                Else
                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, False, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 1
                End If
            Else
                ' The refusal path logs msgFail followed by the reason in sMsg, and the end line,
                ' without a transaction entry.
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                Return 1
            End If
        Catch ex As Exception
            DataAccess.GeneralConstants.WriteToLogFile(ex.Message & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, True)
            Return 1
        Finally
            ' The input handle is released on every exit path.
            ReleaseDataset(pInDataset)
        End Try

    End Function
    ''' <summary>
    ''' Generalizes a polygon set with tolerance dGenTol. bStandAlone picks the PolygonTools route
    ''' over the GeoprocessingTools route, and the return value is 0 for a produced output and 1
    ''' otherwise.
    ''' </summary>
    Public Function GeneralizePolygons(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dGenTol As Double,
                                       Optional bStandAlone As Boolean = False) As Integer

        Dim sProcessInfoLogFName As String = My.Resources.LogGeneralizePolygons
        Dim sSubProcessName As String = My.Resources.capGeneralizePolygons
        Dim sAnalysisLogFName As String = "PolygonAnalysis.log"
        Dim bReady As Boolean
        Dim bLoadedFollowDirection As Boolean = False
        Dim bLogInitialized As Boolean = False
        Dim pInDataset As DataAccess.DatasetHandle = Nothing

        Try

            Dim sMsg As String
            Dim bConfigLoaded As Boolean
            Dim rslt As Boolean
            Dim nFeatCnt As Long
            Dim pOutDataset As DataAccess.DatasetHandle

            sMsg = String.Empty

            pInDataset = DataAccess.DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrCantOpenDatasetInProcess & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            ' Only the PolygonSet type is accepted, with ErrPolygonDataset logged for anything
            ' else.
            If Not DataAccess.DatasetKind.GetDatasetType(pInDataset) = DataAccess.RtnDatasetType.Dataset_Type_PolygonSet Then
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.ErrPolygonDataset & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, False)
                Return 1
            End If

            'Check on the feature count.  If we dont have advanced yet, then limit to 100 featcn
            DataAccess.LicenseChecker.RefreshLicense()
            ' This is the same licence gate: the weighted CountBuffer total must be exactly 10
            ' before the level and extension checks.
            If Not (2 * DataAccess.LookupTables.CountBuffer(5) + DataAccess.LookupTables.CountBuffer(2) + DataAccess.LookupTables.CountBuffer(9)) = 10 Then
                rslt = DataAccess.LicenseChecker.ReportLicenseProblem("Level II")
                sMsg = My.Resources.ErrNotLicensed
                bReady = False
            Else
                If Not DataAccess.LicenseState.IsFullLicense(DataAccess.LicenseState.GetLicenseLevel()) Then
                    If DataAccess.LicenseState.HasExtension Then
                        ' Under a partial licence with the extension, more than 100 input features
                        ' refuses the job.
                        nFeatCnt = pInDataset.ActiveLayer.GetFeatureCount(1)
                        If nFeatCnt > 100 Then
                            sMsg = My.Resources.ErrNotLicensedFeatCnt
                            bReady = False
                        Else
                            bReady = True
                        End If
                    Else
                        sMsg = My.Resources.ErrCapCheckOutFirst
                        bReady = False
                    End If
                Else
                    bReady = True
                End If
            End If

            ' The output name is tested only after the licence passes, so ErrOutXGDB never
            ' replaces a licence message.
            If bReady = True Then
                Dim sMsg2 As String
                sMsg2 = sOutFName
                If DataAccess.DatasetHandle.OutputExists(sMsg2) Then
                    sMsg = My.Resources.ErrOutXGDB
                    bReady = False
                Else
                    bReady = True
                End If
            End If
            ' Initialization runs for refused and accepted jobs alike.
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()
            bConfigLoaded = DataAccess.EnvironmentSetup.InitializeEnvironment()

            If bReady Then
                Dim pInit As Boolean = DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrStartProcess, sProcessInfoLogFName, True)


                ' The standalone route calls DensifyPolygonsV3, the same routine DensifyPolygons
                ' uses, but with True as the last argument where that method passes False. The
                ' other route calls GeneralizePolygons with True.
                If bStandAlone Then
                    pOutDataset = DataAccess.PolygonTools.DensifyPolygonsV3(pInDataset, sOutFName, dGenTol, True)
                Else
                    pOutDataset = DataAccess.GeoprocessingTools.GeneralizePolygons(pInDataset, sOutFName, dGenTol, True)
                End If
                ' Either route signals failure only by returning Nothing.
                If Not pOutDataset Is Nothing Then

                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()

                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, True, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgSuccess, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 0
                Else
                    DataAccess.GeneralConstants.WriteTransactionLogEntry(sProcessInfoLogFName, sInDatasetName, sOutFName, False, "", "")
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                    DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                    Return 1
                End If
            Else
                ' This is the refusal path: msgFail plus the reason in sMsg, then the end line,
                ' and no tool call.
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.msgFail & sMsg, sProcessInfoLogFName, True)
                DataAccess.GeneralConstants.WriteToLogFile(My.Resources.StrProcessEnd, "", False)
                Return 1
            End If
        Catch ex As Exception
            DataAccess.GeneralConstants.WriteToLogFile(ex.Message & DataAccess.NativeMethods.GetLastErrorMessage(), sProcessInfoLogFName, True)
            Return 1
        Finally
            ' The input handle is released here on every exit, including after exceptions.
            ReleaseDataset(pInDataset)
        End Try

    End Function
End Class
End Namespace
