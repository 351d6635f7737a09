' Each public function runs one geometry operation through the same gatekeeping: open the input
' dataset by name, for most operations check its type, check the license, refuse an output name
' that already exists, then hand the open dataset to a worker in KeyValueSelectors or
' DistanceSelectors. The worker returns an output DatasetHandle or Nothing, and only a non-Nothing
' result counts as success. Every function returns 0 on success and 1 on any failure, logging
' through GeneralConstants and writing a transaction entry once the worker has been called. The
' input dataset is released in each Finally block, so it is freed on early returns and exceptions
' alike, while the output handle is disposed right after a successful run.
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

    ''' <summary>
    ''' iNumberNeighbours, dCutOff and bAddDuplicates go straight to KeyValueSelectors.ConnectPoints
    ''' with no range checks here; when the caller omits them, the defaults 1, 0 and False are what
    ''' the worker receives.
    ''' </summary>
    Public Function ConnectPoints(ByVal sInDatasetName As String, ByVal sOutFName As String, Optional ByVal iNumberNeighbours As Integer = 1,
                                  Optional ByVal dCutOff As Double = 0, Optional ByVal bAddDuplicates As Boolean = False) As Integer

        ' The function name is decoded once and used as the source tag for every log line and for
        ' the transaction entry, so all messages from one call carry the same tag.
        Dim sFuncName As String = StringDecoder.Decode(65433)
        Dim bOK As Boolean
        ' Declared outside the Try so the Finally block can reach it; if opening fails it stays
        ' Nothing, and ReleaseDataset is still called with it on the way out.
        Dim pInDataset As DatasetHandle = Nothing

        Try
            Dim sError As String
            sError = String.Empty
            ' An empty second argument is used for every open in this class. A Nothing result is
            ' the only open failure checked, and the native last-error text is appended to the log
            ' line to give the reason.
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' ConnectPoints compares against a different dataset type string than StationPoints,
            ' CleanDangles, RenodePolylines and ExportNodes, which all share one. A mismatch
            ' returns 1 before any license or output check runs, so no transaction entry is
            ' written.
            If DatasetKind.GetDatasetType(pInDataset) <> StringDecoder.Decode(324) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3411) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' check the license; in demo mode the output is limited to 100 features
            LicenseChecker.RefreshLicense()
            ' The license is refreshed first so that the counts read here reflect its current
            ' state. The three counts, with the first weighted by 2, must sum to exactly 10; any
            ' other sum reports a license problem and fails with the message set here, skipping
            ' both the feature count and the output-name check.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bLicenseMsg As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sError = StringDecoder.Decode(55714)
                bOK = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                ' Below the full license level, only an installed extension lets the run go ahead,
                ' and then only for small inputs; without the extension the run is refused with
                ' its own message.
                If LicenseState.HasExtension Then
                    Dim lFeatureCount As Long = pInDataset.ActiveLayer.GetFeatureCount(1)
                    ' The test is strictly greater than 100, so a layer with 100 features passes
                    ' and one with 101 fails with the size message.
                    If lFeatureCount > 100 Then
                        sError = StringDecoder.Decode(55755)
                        bOK = False
                    Else
                        bOK = True
                    End If
                Else
                    sError = StringDecoder.Decode(55866)
                    bOK = False
                End If
            Else
                bOK = True
            End If
            ' The output name is checked only when the license passed, so a license failure keeps
            ' its own message in sError instead of being overwritten by the existing-output
            ' message.
            If bOK Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sError = StringDecoder.Decode(55887)
                    bOK = False
                Else
                    bOK = True
                End If
            End If
            Dim bSetupOutFileOK As Boolean
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()

            ' process only if all checks passed
            If bOK Then
                ' The start line is logged only on the path that actually reaches the worker.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
                ' A Nothing result is the only failure signal checked from the worker. An
                ' exception thrown inside it skips WriteTransactionLogEntry and ends in the Catch below.
                Dim pOutDataset As DatasetHandle = KeyValueSelectors.ConnectPoints(pInDataset, sOutFName, iNumberNeighbours, dCutOff, bAddDuplicates)
                If pOutDataset IsNot Nothing Then
                    ' The output handle's layer is disposed before its dataset, and both before
                    ' the success entry is written; the input dataset stays open until Finally
                    ' releases it.
                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()
                    ' The transaction entry records the input and output names with the result
                    ' given as the string form of True; the two trailing arguments are always
                    ' empty here.
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                End If
                ' Reached when the worker returned Nothing. In this method every branch that sets
                ' sError also clears bOK, so sError is still empty at this point and the failure
                ' line carries only the decoded prefix.
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(False), "", "")
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            ' Reached when a license or output check failed; no transaction entry is written on
            ' this path, only the failure line with the reason held in sError.
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Return 1

        Catch exc As Exception
            ' generic error message generated when current function crashes
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetLastErrorMessage(), sFuncName, True)
            ' Any exception, whether from the license calls, the setup calls or the worker, ends
            ' here with 1, and the native last-error text is appended to the exception message.
            Return 1
        Finally
            ' Runs on every exit, including the early returns after a failed open or type check,
            ' so the input is released exactly once per call.
            ReleaseDataset(pInDataset)
        End Try

    End Function

    ''' <summary>
    ''' Unlike ConnectPoints, a reduced license with the extension carries no feature-count limit
    ''' here. dStationDistance is forwarded to the worker unchecked, so zero or negative values
    ''' reach it as given.
    ''' </summary>
    Public Function StationPoints(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dStationDistance As Double) As Integer

        Dim sFuncName As String = StringDecoder.Decode(65460)
        Dim bOK As Boolean
        Dim pInDataset As DatasetHandle = Nothing

        Try
            Dim sError As String
            sError = String.Empty
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' Uses the same expected type string as CleanDangles, RenodePolylines and ExportNodes;
            ' a mismatch returns 1 before the license is checked.
            If DatasetKind.GetDatasetType(pInDataset) <> StringDecoder.Decode(773) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3205) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' check the license
            LicenseChecker.RefreshLicense()
            ' Same license rule as in ConnectPoints: the weighted sum of the three counts must be
            ' exactly 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bLicenseMsg As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sError = StringDecoder.Decode(55714)
                bOK = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                ' The reduced-license message is stored before the extension test, so sError keeps
                ' that text even when the extension lets the run go ahead.
                sError = StringDecoder.Decode(55866)
                If LicenseState.HasExtension Then
                    bOK = True
                Else
                    bOK = False
                End If
            Else
                bOK = True
            End If
            If bOK Then
                ' Only reached with bOK True; an existing output replaces any earlier text in
                ' sError with the existing-output message.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sError = StringDecoder.Decode(55887)
                    bOK = False
                Else
                    bOK = True
                End If
            End If
            Dim bSetupOutFileOK As Boolean
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()

            ' process only if all checks passed
            If bOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
                ' A decoded constant is passed as the worker's last argument, after the station
                ' distance.
                Dim pOutDataset As DatasetHandle = KeyValueSelectors.StationPoints(pInDataset, sOutFName, dStationDistance, StringDecoder.Decode(5281))
                ' As in every function here, a non-Nothing handle is the only success signal; its
                ' layer and dataset are disposed before logging.
                If pOutDataset IsNot Nothing Then
                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                End If
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(False), "", "")
                ' When the run went through the reduced-license branch, sError still holds that
                ' message here, so it is appended to the failure line even though the failure came
                ' from the worker.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Return 1

        Catch exc As Exception
            ' generic error message generated when current function crashes
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetLastErrorMessage(), sFuncName, True)
            Return 1
        Finally
            ' Releases the input dataset on every path out of StationPoints.
            ReleaseDataset(pInDataset)
        End Try

    End Function

    ''' <summary>
    ''' No dataset type check precedes the license test, so any dataset that opens reaches the
    ''' worker. sSQLExpression is passed through unchanged, with no validation in this function.
    ''' </summary>
    Public Function SelectAndFlip(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sSQLExpression As String) As Integer

        Dim sFuncName As String = StringDecoder.Decode(65487)
        ' sAlias and sCategory are fixed decoded values; they are only used as arguments to
        ' DistanceSelectors.SelectAndFlip.
        Dim sAlias As String = StringDecoder.Decode(65514)
        Dim sCategory As String = StringDecoder.Decode(2640)
        Dim pInDataset As DatasetHandle = Nothing

        Try
            ' bOK is declared inside the Try here; it is only read within the Try, so its scope
            ' does not matter to the Catch or Finally.
            Dim bOK As Boolean
            Dim sError As String
            sError = String.Empty
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' check the license
            LicenseChecker.RefreshLicense()
            ' Same weighted-sum license rule as the other functions; a failure logs the license
            ' problem and leaves bOK False.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bLicenseMsg As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sError = StringDecoder.Decode(55714)
                bOK = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                ' As in StationPoints, the reduced-license text is set up front and remains in
                ' sError when the extension allows the run, with no feature-count limit applied.
                sError = StringDecoder.Decode(55866)
                If LicenseState.HasExtension Then
                    bOK = True
                Else
                    bOK = False
                End If
            Else
                bOK = True
            End If
            If bOK Then
                ' The existing-output check guards only sOutFName; the input dataset name is not
                ' compared with it.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sError = StringDecoder.Decode(55887)
                    bOK = False
                Else
                    bOK = True
                End If
            End If
            Dim bSetupOutFileOK As Boolean
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()

            ' process only if all checks passed
            If bOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
                ' The output name, the expression and the two fixed strings go to the worker in
                ' that order; a Nothing result leads to the failure entry below.
                Dim pOutDataset As DatasetHandle = DistanceSelectors.SelectAndFlip(pInDataset, sOutFName, sSQLExpression, sAlias, sCategory)
                If pOutDataset IsNot Nothing Then
                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                End If
                ' The failure entry is written only after the worker has been called; an exception
                ' thrown inside the worker skips it and ends in the Catch.
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(False), "", "")
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Return 1

        Catch exc As Exception
            ' generic error message generated when current function crashes
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetLastErrorMessage(), sFuncName, True)
            Return 1
        Finally
            ' Frees the input dataset whether SelectAndFlip succeeded, failed a check or threw.
            ReleaseDataset(pInDataset)
        End Try

    End Function

    ''' <summary>
    ''' dDanglingTol is required, while bNearest and dFuzzy default to False and 0; all three are
    ''' forwarded without range checks.
    ''' </summary>
    Public Function CleanDangles(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dDanglingTol As Double,
                                 Optional ByVal bNearest As Boolean = False, Optional ByVal dFuzzy As Double = 0) As Integer

        Dim sFuncName As String = StringDecoder.Decode(65545)
        Dim bOK As Boolean
        Dim pInDataset As DatasetHandle = Nothing

        Try
            Dim sError As String
            sError = String.Empty
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' Requires the same dataset type as StationPoints; any other type returns 1 with the
            ' native error text appended.
            If DatasetKind.GetDatasetType(pInDataset) <> StringDecoder.Decode(773) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3205) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' check the license; in demo mode the output is limited to 100 features
            LicenseChecker.RefreshLicense()
            ' Same weighted-sum license rule; with a reduced license the extension path below also
            ' enforces the 100-feature limit.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bLicenseMsg As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sError = StringDecoder.Decode(55714)
                bOK = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    Dim lFeatureCount As Long = pInDataset.ActiveLayer.GetFeatureCount(1)
                    ' Counts above 100 fail; exactly 100 is still accepted.
                    If lFeatureCount > 100 Then
                        sError = StringDecoder.Decode(55755)
                        bOK = False
                    Else
                        bOK = True
                    End If
                Else
                    sError = StringDecoder.Decode(55866)
                    bOK = False
                End If
            Else
                bOK = True
            End If
            If bOK Then
                ' A run that passed the license can still fail here if sOutFName already exists,
                ' with sError set to the existing-output message.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sError = StringDecoder.Decode(55887)
                    bOK = False
                Else
                    bOK = True
                End If
            End If
            Dim bSetupOutFileOK As Boolean
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()

            ' process only if all checks passed
            If bOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
                ' A fixed False fills the worker's fifth argument, between bNearest and dFuzzy, so
                ' callers of this function cannot change that setting.
                Dim pOutDataset As DatasetHandle = DistanceSelectors.CleanDangles(pInDataset, sOutFName, dDanglingTol, bNearest, False, dFuzzy)
                If pOutDataset IsNot Nothing Then
                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                End If
                ' Records the failed run with the string form of False; in this method sError is
                ' empty at this point because every branch that set it also stopped the run.
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(False), "", "")
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Return 1

        Catch exc As Exception
            ' generic error message generated when current function crashes
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetLastErrorMessage(), sFuncName, True)
            Return 1
        Finally
            ' Releases the input dataset on every exit from CleanDangles.
            ReleaseDataset(pInDataset)
        End Try

    End Function

    ''' <summary>
    ''' Like SelectAndFlip, there is no dataset type check, so the license and output-name checks
    ''' are the only gates before the field lists are parsed.
    ''' </summary>
    Public Function CleanPseudoNodes(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sDissolveFields As String,
                                     Optional ByVal sUpdateRules As String = "") As Integer

        Dim sFuncName As String = StringDecoder.Decode(65570)
        Dim bOK As Boolean
        Dim pInDataset As DatasetHandle = Nothing

        Try
            Dim sError As String
            sError = String.Empty
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' check the license; in demo mode the output is limited to 100 features
            LicenseChecker.RefreshLicense()
            ' Same weighted-sum license rule as the other functions; a failure here skips parsing
            ' entirely.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bLicenseMsg As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sError = StringDecoder.Decode(55714)
                bOK = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    ' The 100-feature limit for a reduced license with the extension applies here
                    ' too; 101 or more features fail.
                    Dim lFeatureCount As Long = pInDataset.ActiveLayer.GetFeatureCount(1)
                    If lFeatureCount > 100 Then
                        sError = StringDecoder.Decode(55755)
                        bOK = False
                    Else
                        bOK = True
                    End If
                Else
                    sError = StringDecoder.Decode(55866)
                    bOK = False
                End If
            Else
                bOK = True
            End If
            If bOK Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sError = StringDecoder.Decode(55887)
                    bOK = False
                Else
                    bOK = True
                End If
            End If
            Dim bSetupOutFileOK As Boolean
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()

            ' process only if all checks passed
            If bOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
                ' The dissolve field string is parsed against the open input dataset with a
                ' decoded third argument. Parsing runs after the start line is logged and inside
                ' the Try, so a parse exception goes to the Catch without any transaction entry.
                Dim lstDissolveFields As List(Of String) = UpdateRuleParser.ParseFieldList(pInDataset, sDissolveFields, StringDecoder.Decode(5708))
                ' sUpdateRules defaults to an empty string, which is still handed to the parser
                ' rather than skipped; the same decoded third argument is used as for the field
                ' list.
                Dim dictUpdateRules As Dictionary(Of String, String) = UpdateRuleParser.ParseUpdateRules(pInDataset, sUpdateRules, StringDecoder.Decode(5708))
                ' The worker receives the parsed list and dictionary, not the raw strings.
                Dim pOutDataset As DatasetHandle = DistanceSelectors.CleanPseudoNodes(pInDataset, sOutFName, lstDissolveFields, dictUpdateRules)
                If pOutDataset IsNot Nothing Then
                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                End If
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(False), "", "")
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Return 1

        Catch exc As Exception
            ' generic error message generated when current function crashes
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetLastErrorMessage(), sFuncName, True)
            Return 1
        Finally
            ' Releases the input dataset on every exit from CleanPseudoNodes.
            ReleaseDataset(pInDataset)
        End Try

    End Function

    ''' <summary>
    ''' The optional arguments go to the worker as given, except sEndOption, which is reduced to a
    ''' Boolean first; with the defaults, the distance is 0 and the buffer field is empty.
    ''' </summary>
    Public Function BufferPolylines(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sSideOption As String, ByVal sEndOption As String,
                                    Optional ByVal dBufferDistance As Double = 0, Optional ByVal sBufferField As String = "",
                                    Optional ByVal bDissolve As Boolean = False, Optional ByVal sDissolveFields As String = "",
                                    Optional ByVal sStatisticsFields As String = "", Optional ByVal bCreateMultipart As Boolean = False) As Integer

        Dim sFuncName As String = StringDecoder.Decode(65640)
        Dim pInDataset As DatasetHandle = Nothing

        Try
            Dim bOK As Boolean
            Dim sError As String
            sError = String.Empty
            ' No dataset type check follows the open here, so any dataset that opens continues to
            ' the end-option and license steps.
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            Dim bEndOption As Boolean
            ' Only the input is lower-cased before an exact comparison with the decoded value; any
            ' text that does not match, including an empty string, gives False. This runs before
            ' the license check, so it is computed even for runs that are then refused.
            If LCase(sEndOption) = StringDecoder.Decode(25685) Then
                bEndOption = True
            Else
                bEndOption = False
            End If

            ' check the license; in demo mode the output is limited to 100 features
            LicenseChecker.RefreshLicense()
            ' Same weighted-sum license rule as the other functions; the 100-feature limit below
            ' applies to a reduced license with the extension.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bLicenseMsg As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sError = StringDecoder.Decode(55714)
                bOK = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    Dim lFeatureCount As Long = pInDataset.ActiveLayer.GetFeatureCount(1)
                    If lFeatureCount > 100 Then
                        sError = StringDecoder.Decode(55755)
                        bOK = False
                    Else
                        bOK = True
                    End If
                Else
                    sError = StringDecoder.Decode(55866)
                    bOK = False
                End If
            Else
                bOK = True
            End If
            If bOK Then
                ' Only sOutFName is checked for an existing output; the dissolve and statistics
                ' field strings are not checked here.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sError = StringDecoder.Decode(55887)
                    bOK = False
                Else
                    bOK = True
                End If
            End If
            Dim bSetupOutFileOK As Boolean
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()

            ' process only if all checks passed
            If bOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
                ' sSideOption is not converted and goes to the worker as text, while the end
                ' option goes as the Boolean computed above; the field strings are also passed
                ' raw, not parsed as in CleanPseudoNodes.
                Dim pOutDataset As DatasetHandle = DistanceSelectors.BufferPolylines(pInDataset, sOutFName, sSideOption, bEndOption, dBufferDistance, sBufferField,
                                                                                     bDissolve, sDissolveFields, sStatisticsFields, bCreateMultipart)
                If pOutDataset IsNot Nothing Then
                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()
                    ' The success entry records only the input and output names, not the buffer
                    ' settings used.
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                End If
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(False), "", "")
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Return 1

        Catch exc As Exception
            ' generic error message generated when current function crashes
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetLastErrorMessage(), sFuncName, True)
            Return 1
        Finally
            ' Releases the input dataset on every exit from BufferPolylines.
            ReleaseDataset(pInDataset)
        End Try

    End Function

    ''' <summary>
    ''' Produces two outputs, sOutFName and sRenodedFName, so both names must be free before the
    ''' worker runs.
    ''' </summary>
    Public Function RenodePolylines(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sRenodedFName As String) As Integer

        Dim sFuncName As String = StringDecoder.Decode(65671)
        Dim bOK As Boolean
        Dim pInDataset As DatasetHandle = Nothing

        Try
            Dim sError As String
            sError = String.Empty
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' Requires the same dataset type as CleanDangles and ExportNodes; a mismatch returns 1
            ' before the license is read.
            If DatasetKind.GetDatasetType(pInDataset) <> StringDecoder.Decode(773) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3205) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' check the license; in demo mode the output is limited to 100 features
            LicenseChecker.RefreshLicense()
            ' Same weighted-sum license rule; a reduced license with the extension is limited to
            ' 100 features below.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bLicenseMsg As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sError = StringDecoder.Decode(55714)
                bOK = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    Dim lFeatureCount As Long = pInDataset.ActiveLayer.GetFeatureCount(1)
                    If lFeatureCount > 100 Then
                        sError = StringDecoder.Decode(55755)
                        bOK = False
                    Else
                        bOK = True
                    End If
                Else
                    sError = StringDecoder.Decode(55866)
                    bOK = False
                End If
            Else
                bOK = True
            End If
            If bOK Then
                ' Both output names are checked in turn, and either one existing stops the run
                ' with the same message, so the log line does not say which of the two exists.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sError = StringDecoder.Decode(55887)
                    bOK = False
                ElseIf DatasetHandle.OutputExists(sRenodedFName) Then
                    sError = StringDecoder.Decode(55887)
                    bOK = False
                Else
                    bOK = True
                End If
            End If
            Dim bSetupOutFileOK As Boolean
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()

            ' process only if all checks passed
            If bOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
                ' The worker gets both output names; only the returned handle for the main output
                ' is disposed here.
                Dim pOutDataset As DatasetHandle = DistanceSelectors.RenodePolylines(pInDataset, sOutFName, sRenodedFName)
                If pOutDataset IsNot Nothing Then
                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()
                    ' The transaction entry names only sOutFName; sRenodedFName is not recorded in
                    ' it.
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                End If
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(False), "", "")
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Return 1

        Catch exc As Exception
            ' generic error message generated when current function crashes
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetLastErrorMessage(), sFuncName, True)
            Return 1
        Finally
            ' Releases the input dataset on every exit from RenodePolylines.
            ReleaseDataset(pInDataset)
        End Try

    End Function

    ' export network nodes
    ' sOutFName: output dataset
    ' bDangling: export dangling nodes
    ' bPseudo: export pseudo nodes
    ' bRegular: export regular nodes
    ' sLinkField: links' id field
    Public Function ExportNodes(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal bDangling As Boolean,
                                ByVal bPseudo As Boolean, ByVal bRegular As Boolean,
                                Optional ByVal sLinkField As String = "") As Integer

        ' The decoded function name tags every log line from ExportNodes.
        Dim sFuncName As String = StringDecoder.Decode(65735)
        Dim bOK As Boolean
        Dim pInDataset As DatasetHandle = Nothing

        Try
            Dim sError As String
            sError = String.Empty
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' Requires the same dataset type as the other line-oriented functions; a mismatch
            ' returns 1 without reaching the license check.
            If DatasetKind.GetDatasetType(pInDataset) <> StringDecoder.Decode(773) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3205) & NativeMethods.GetLastErrorMessage(), sFuncName, False)
                Return 1
            End If

            ' check the license; in demo mode the output is limited to 100 features
            LicenseChecker.RefreshLicense()
            ' Same weighted-sum license rule as the other functions.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bLicenseMsg As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sError = StringDecoder.Decode(55714)
                bOK = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    Dim lFeatureCount As Long = pInDataset.ActiveLayer.GetFeatureCount(1)
                    ' With a reduced license and the extension, more than 100 features stops the
                    ' export.
                    If lFeatureCount > 100 Then
                        sError = StringDecoder.Decode(55755)
                        bOK = False
                    Else
                        bOK = True
                    End If
                Else
                    sError = StringDecoder.Decode(55866)
                    bOK = False
                End If
            Else
                bOK = True
            End If
            If bOK Then
                ' Only the single output name is checked; the link field is not validated in this
                ' function.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sError = StringDecoder.Decode(55887)
                    bOK = False
                Else
                    bOK = True
                End If
            End If
            Dim bSetupOutFileOK As Boolean
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()
            bSetupOutFileOK = EnvironmentSetup.InitializeEnvironment()

            ' process only if all checks passed
            If bOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
                ' The three node-kind flags are forwarded independently, and this function does
                ' not require any of them to be True, so a call with all three False still reaches
                ' the worker; sLinkField defaults to an empty string and is passed as is.
                Dim pOutDataset As DatasetHandle = DistanceSelectors.ExportNodes(pInDataset, sOutFName, bDangling, bPseudo, bRegular, sLinkField)
                If pOutDataset IsNot Nothing Then
                    pOutDataset.ActiveLayer.Dispose()
                    pOutDataset.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                End If
                ' Written only when the worker returned Nothing; sError is still empty here
                ' because every branch that sets it also stops the run.
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(False), "", "")
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

            GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sError, sFuncName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            Return 1

        Catch exc As Exception
            ' generic error message generated when current function crashes
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetLastErrorMessage(), sFuncName, True)
            Return 1
        Finally
            ' Releases the input dataset on every exit from ExportNodes, including the Catch path.
            ReleaseDataset(pInDataset)
        End Try

    End Function

End Class
End Namespace
