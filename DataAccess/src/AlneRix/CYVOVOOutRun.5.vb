' Runs several geoprocessing operations on named datasets and reports each outcome as an Integer:
' 0 for success and 1 for any failure. Every public function follows the same order. It opens its
' inputs with DatasetHandle.OpenDataset, refreshes the licence, and passes a licence gate and then
' an output-existence gate. It then calls EnvironmentSetup.InitializeEnvironment and runs one
' AttributeTransferTool, KeyValueSelectors or DuplicateRemovalTool routine. The returned output
' handle is disposed, and the outcome is written with GeneralConstants.WriteTransactionLogEntry
' and WriteToLogFile. Input handles are declared outside Try, so Finally passes each one to
' ReleaseDataset on every exit path, including early returns and exceptions. The functions share
' no instance state; they share only the static helpers they call in this order.
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun


    ''' <summary>
    ''' Joins attributes of sJoinDatasetName onto sTargetDatasetName and writes the result to
    ''' sOutFName. sJoinType selects one of two AttributeTransferTool routines. bKeepAll is passed
    ''' only to the plain join, and bCalcInAreaLengthStats only to the statistics join. sJoinFields
    ''' defaults to an empty string and is passed through unchanged. Returns 0 only when the chosen
    ''' routine returns a non-Nothing output handle.
    ''' </summary>
    Public Function SpatialJoin(ByVal sTargetDatasetName As String, ByVal sJoinDatasetName As String, ByVal sOutFName As String, ByVal sJoinType As String, ByVal dCutOff As Double, Optional ByVal sJoinFields As String = "", Optional ByVal bKeepAll As Boolean = True, Optional ByVal bCalcInAreaLengthStats As Boolean = False) As Integer
        ' sAppName is the source name for every log line and the first field of the transaction
        ' entry. sAlgOption and sAlgEngine are passed to the join routine and are not read
        ' anywhere else.
        Dim sAppName As String = StringDecoder.Decode(58978)
        Dim sAlgOption As String = StringDecoder.Decode(59001)
        Dim sAlgEngine As String = StringDecoder.Decode(2640)
        ' Both handles start as Nothing and are declared before Try, so the Finally block can
        ' release them even if an open fails or throws.
        Dim pTargetDS As DatasetHandle = Nothing
        Dim pJoinDS As DatasetHandle = Nothing
        Try


            Dim bEnvOK As Boolean
            Dim bLicenseReported As Boolean
            Dim bEnvReady As Boolean

            Dim sMessage As String = String.Empty
            ' A failed open returns at once, before WriteTransactionLogEntry. The user sees the message,
            ' but the run is not recorded as finished.
            pTargetDS = DatasetHandle.OpenDataset(sTargetDatasetName, "")
            If pTargetDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(58757) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If
            ' The join dataset is opened only after the target opened. If the target fails,
            ' pJoinDS is still Nothing when Finally runs.
            pJoinDS = DatasetHandle.OpenDataset(sJoinDatasetName, "")
            If pJoinDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(59026) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If

            ' The licence is refreshed before LookupTables and LicenseState are read, so the
            ' checks below see current values.
            LicenseChecker.RefreshLicense()
            ' Weighted sum gate: the count from buffer 5 counts twice, and the total must be
            ' exactly 10. For example, counts 3, 2 and 2 give 2*3+2+2 = 10 and continue, while 4,
            ' 2 and 2 give 12 and fail. A failure reports the problem and leaves bEnvOK False.
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseReported = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bEnvOK = False
            Else
                ' A full licence passes outright. Without one, the extension passes only for small
                ' inputs, and no extension fails with its own message.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' VB's Or evaluates both operands, so both layers are always counted. The
                        ' limit is strict: a layer with exactly 100 features passes and one with
                        ' 101 blocks the run.
                        If pJoinDS.ActiveLayer.GetFeatureCount(1) > 100 Or pTargetDS.ActiveLayer.GetFeatureCount(1) > 100 Then
                            sMessage = StringDecoder.Decode(55755)
                            bEnvOK = False
                        Else
                            bEnvOK = True
                        End If
                    Else
                        sMessage = StringDecoder.Decode(55866)
                        bEnvOK = False
                    End If

                Else
                    bEnvOK = True

                End If
            End If

            ' The output check runs only after the licence gate passed. An existing sOutFName then
            ' replaces any earlier message and sets bEnvOK back to False.
            If bEnvOK Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = StringDecoder.Decode(55887)
                    bEnvOK = False
                Else
                    bEnvOK = True
                End If
            End If

            ' Environment initialisation runs whether or not the gates passed, and before their
            ' result is acted on. bEnvReady is assigned but is not consulted by any branch below.
            bEnvReady = EnvironmentSetup.InitializeEnvironment()
            bEnvReady = EnvironmentSetup.InitializeEnvironment()

            If bEnvOK Then
                ' The start entry is logged only for runs that passed both gates, so a gate
                ' failure produces no start line.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sAppName, True)

                Dim pOutDS As DatasetHandle = Nothing
                ' Both sides are upper-cased, so the match ignores case: "abc", "Abc" and "ABC"
                ' select the same routine. Any other value falls to the final Else.
                If sJoinType.ToUpper = StringDecoder.Decode(59091).ToUpper Then
                    ' CSng narrows the Double cutoff to Single, so precision beyond about seven
                    ' significant digits is lost. For example, 0.1 arrives as roughly 0.100000001.
                    pOutDS = AttributeTransferTool.ABSpatialJoin(pTargetDS, pJoinDS, sOutFName, CSng(dCutOff), sJoinFields, bKeepAll, sAlgOption, sAlgEngine, "")

                ElseIf sJoinType.ToUpper = StringDecoder.Decode(59110).ToUpper Then
                    ' The statistics routine takes bCalcInAreaLengthStats in place of bKeepAll,
                    ' and it receives no trailing empty-string argument.
                    pOutDS = AttributeTransferTool.ABSpatialJoinDataStatistics(pTargetDS, pJoinDS, sOutFName, CSng(dCutOff), sJoinFields, bCalcInAreaLengthStats, sAlgOption, sAlgEngine)
                Else
                    ' An unrecognised join type is logged here and leaves pOutDS Nothing. Control
                    ' then reaches the failure branch below, which also writes a False transaction
                    ' entry.
                    pOutDS = Nothing
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(59131) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                End If
                ' The caller owns the returned handle. Its layer is disposed before its dataset,
                ' and only then is success recorded, so the output is closed before the
                ' transaction entry is written.
                If Not pOutDS Is Nothing Then
                    pOutDS.ActiveLayer.Dispose()
                    pOutDS.Dataset.Dispose()
                    ' Transaction fields, in order: app name, primary input, output name,
                    ' CStr(True) (the text "True"), an empty field, and the second input dataset
                    ' name.
                    GeneralConstants.WriteTransactionLogEntry(sAppName, sTargetDatasetName, sOutFName, CStr(True), "", sJoinDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                Else

                    ' A run that passed the gates but got no output is still recorded, with
                    ' CStr(False), so the transaction log shows an attempt that failed.
                    GeneralConstants.WriteTransactionLogEntry(sAppName, sTargetDatasetName, sOutFName, CStr(False), "", sJoinDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If
            Else
                ' A gate failure logs the message from whichever check failed last, then returns 1
                ' without writing any transaction entry.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Any exception inside Try is caught here and turned into return code 1. The native
            ' last-error text is appended to ex.Message.
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sAppName, True)
            Return 1
        Finally
            ' Finally runs after every Return inside Try, so both handles are released on success,
            ' failure and exceptions alike. One of them may still be Nothing here.
            ReleaseDataset(pTargetDS)
            ReleaseDataset(pJoinDS)
        End Try
    End Function
    ''' <summary>
    ''' Computes closest-feature distances within a single input dataset and writes them to
    ''' sOutFName, limited by dCutOff. Only one handle is opened, so the transaction entry leaves
    ''' its second dataset field empty.
    ''' </summary>
    Public Function ClosestFeatureDistance(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dCutOff As Double) As Integer
        Dim sAppName As String = StringDecoder.Decode(59172)
        Dim sAlgOption As String = StringDecoder.Decode(59217)
        Dim sAlgEngine As String = StringDecoder.Decode(2640)

        Dim pInDS As DatasetHandle = Nothing
        Try
            Dim bEnvOK As Boolean
            Dim bEnvReady As Boolean
            Dim bLicenseReported As Boolean
            Dim sMessage As String = String.Empty
            ' This is the only input. A failed open returns 1 before the licence check, and no
            ' transaction entry is written.
            pInDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If



            LicenseChecker.RefreshLicense()
            ' The same weighted-sum gate as the other functions: the count from buffer 5 is
            ' doubled, and the total must equal 10.
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseReported = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bEnvOK = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    ' Unlike the two-dataset functions, the extension tier here has no 100-feature
                    ' limit. Any input size passes once HasExtension is True.
                    If LicenseState.HasExtension Then
                        bEnvOK = True
                    Else
                        sMessage = StringDecoder.Decode(55866)
                        bEnvOK = False
                    End If

                Else
                    bEnvOK = True

                End If
            End If

            If bEnvOK Then
                ' An existing output blocks the run only when the licence gate already passed.
                ' This keeps the licence message from being hidden by the output message.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = StringDecoder.Decode(55887)
                    bEnvOK = False
                Else
                    bEnvOK = True
                End If
            End If

            bEnvReady = EnvironmentSetup.InitializeEnvironment()
            bEnvReady = EnvironmentSetup.InitializeEnvironment()

            If bEnvOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sAppName, True)
                Dim pOutDS As DatasetHandle
                ' The cutoff is narrowed to Single with CSng, as in SpatialJoin and SpiderDiagram.
                pOutDS = AttributeTransferTool.ABClosestFeatureDistance(pInDS, sOutFName, CSng(dCutOff), sAlgOption, sAlgEngine)
                If Not pOutDS Is Nothing Then
                    pOutDS.ActiveLayer.Dispose()
                    pOutDS.Dataset.Dispose()
                    ' The last two fields are empty strings because this operation has no second
                    ' input dataset.
                    GeneralConstants.WriteTransactionLogEntry(sAppName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                Else

                    GeneralConstants.WriteTransactionLogEntry(sAppName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sAppName, True)
            Return 1
        Finally
            ' Only pInDS needs releasing. The output handle was already disposed in the success
            ' branch.
            ReleaseDataset(pInDS)
        End Try
    End Function
    ''' <summary>
    ''' Finds, for features of sInDatasetName, nearby features in sNearDatasetName within dCutOff
    ''' and writes them to sOutFName. bKeepSourceSref is passed straight to ABNear.
    ''' </summary>
    Public Function NearFeature(ByVal sInDatasetName As String, ByVal sNearDatasetName As String, ByVal sOutFName As String, ByVal dCutOff As Double, Optional ByVal bKeepSourceSref As Boolean = True) As Integer
        Dim sAppName As String = StringDecoder.Decode(59266)
        Dim sAlgOption As String = StringDecoder.Decode(59289)
        Dim sAlgEngine As String = StringDecoder.Decode(2640)
        Dim pInDS As DatasetHandle = Nothing
        Dim pNearDS As DatasetHandle = Nothing
        Try
            Dim bEnvOK As Boolean
            Dim bEnvReady As Boolean
            Dim bLicenseReported As Boolean
            Dim sMessage As String = String.Empty
            ' The input is opened first. If it fails, the near dataset is never opened and pNearDS
            ' stays Nothing through Finally.
            pInDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If
            pNearDS = DatasetHandle.OpenDataset(sNearDatasetName, "")
            If pNearDS Is Nothing Then
                ' This log text differs from the input-open failure, so the log shows which of the
                ' two datasets could not be opened.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(52039) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If

            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseReported = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bEnvOK = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Under the extension tier, either dataset having more than 100 features
                        ' blocks the run.
                        If pInDS.ActiveLayer.GetFeatureCount(1) > 100 Or pNearDS.ActiveLayer.GetFeatureCount(1) > 100 Then
                            sMessage = StringDecoder.Decode(55755)
                            bEnvOK = False
                        Else
                            bEnvOK = True
                        End If
                    Else
                        sMessage = StringDecoder.Decode(55866)
                        bEnvOK = False
                    End If

                Else
                    bEnvOK = True

                End If
            End If

            If bEnvOK Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = StringDecoder.Decode(55887)
                    bEnvOK = False
                Else
                    bEnvOK = True
                End If
            End If

            bEnvReady = EnvironmentSetup.InitializeEnvironment()
            bEnvReady = EnvironmentSetup.InitializeEnvironment()

            If bEnvOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sAppName, True)
                ' ABNear receives dCutOff as a Double without CSng, so the cutoff keeps full
                ' precision here.
                Dim pOutDS As DatasetHandle = AttributeTransferTool.ABNear(pInDS, pNearDS, sOutFName, dCutOff, sAlgOption, sAlgEngine, bKeepSourceSref)
                If Not pOutDS Is Nothing Then
                    pOutDS.ActiveLayer.Dispose()
                    pOutDS.Dataset.Dispose()
                    ' Success records the input as the primary dataset and sNearDatasetName in the
                    ' last field.
                    GeneralConstants.WriteTransactionLogEntry(sAppName, sInDatasetName, sOutFName, CStr(True), "", sNearDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                Else

                    ' Failure writes the same fields with CStr(False), so success and failure
                    ' entries differ only in that field.
                    GeneralConstants.WriteTransactionLogEntry(sAppName, sInDatasetName, sOutFName, CStr(False), "", sNearDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sAppName, True)
            Return 1
        Finally
            ReleaseDataset(pInDS)
            ReleaseDataset(pNearDS)
        End Try
    End Function
    ''' <summary>
    ''' Assigns customers to facilities. It writes two outputs: link records to sOutLinkFN and
    ''' facility results to sOutFacilitiesFN. iNumFacilities and the optional name and type fields
    ''' go straight to ABAllocate. dCutOff defaults to 1.0E+09.
    ''' </summary>
    Public Function Allocate(ByVal sFacilitiesDatasetName As String, ByVal sCustomersDatasetName As String, ByVal sOutLinkFN As String, ByVal sOutFacilitiesFN As String, ByVal iNumFacilities As Integer, Optional ByVal sFacNameField As String = "", _
                             Optional ByVal sFacTypeField As String = "", Optional ByVal sCustNameField As String = "", Optional ByVal dCutOff As Double = 1.0E+09, _
                             Optional ByVal bKeepCustomersLayerSref As Boolean = True) As Integer
        Dim sAppName As String = StringDecoder.Decode(28654)
        ' sAppName and sAlgOption are built from the same decoded entry, so they hold the same
        ' text.
        Dim sAlgOption As String = StringDecoder.Decode(28654)
        Dim sAlgEngine As String = StringDecoder.Decode(2640)

        Dim pInDS As DatasetHandle = Nothing
        Dim pNearDS As DatasetHandle = Nothing
        Try
            ' Zero and negative cutoffs are replaced by the default before anything else runs. For
            ' example, 0 or -5 both become 1.0E+09, so a non-positive value never reaches
            ' ABAllocate.
            If dCutOff <= 0 Then
                dCutOff = 1.0E+09
            End If
            Dim bEnvOK As Boolean
            Dim bEnvReady As Boolean
            Dim bLicenseReported As Boolean
            Dim sMessage As String = String.Empty
            ' pInDS holds the facilities dataset and pNearDS the customers dataset. The facilities
            ' dataset must open first.
            pInDS = DatasetHandle.OpenDataset(sFacilitiesDatasetName, "")
            If pInDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If
            pNearDS = DatasetHandle.OpenDataset(sCustomersDatasetName, "")
            If pNearDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(52039) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If

            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseReported = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bEnvOK = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Under the extension tier, the 100-feature limit applies to both the
                        ' facilities and the customers layer.
                        If pInDS.ActiveLayer.GetFeatureCount(1) > 100 Or pNearDS.ActiveLayer.GetFeatureCount(1) > 100 Then
                            sMessage = StringDecoder.Decode(55755)
                            bEnvOK = False
                        Else
                            bEnvOK = True
                        End If
                    Else
                        sMessage = StringDecoder.Decode(55866)
                        bEnvOK = False
                    End If

                Else
                    bEnvOK = True

                End If
            End If

            If bEnvOK Then
                ' Both output names are checked, and Or evaluates both calls. The run is blocked
                ' if either output already exists, even when the other is free.
                If DatasetHandle.OutputExists(sOutLinkFN) Or DatasetHandle.OutputExists(sOutFacilitiesFN) Then
                    sMessage = StringDecoder.Decode(55887)
                    bEnvOK = False
                Else
                    bEnvOK = True
                End If
            End If

            bEnvReady = EnvironmentSetup.InitializeEnvironment()
            bEnvReady = EnvironmentSetup.InitializeEnvironment()

            If bEnvOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sAppName, True)
                ' ABAllocate receives the normalised cutoff as a Double along with every optional
                ' field argument. bKeepCustomersLayerSref is passed unchanged.
                Dim pOutDS As DatasetHandle = AttributeTransferTool.ABAllocate(pInDS, pNearDS, sOutLinkFN, sOutFacilitiesFN, iNumFacilities, sFacNameField, sFacTypeField, sCustNameField, dCutOff, bKeepCustomersLayerSref)
                If Not pOutDS Is Nothing Then
                    pOutDS.ActiveLayer.Dispose()
                    pOutDS.Dataset.Dispose()
                    ' Only sOutLinkFN is recorded as the output. sOutFacilitiesFN does not appear
                    ' in the transaction entry, and the customers dataset fills the last field.
                    GeneralConstants.WriteTransactionLogEntry(sAppName, sFacilitiesDatasetName, sOutLinkFN, CStr(True), "", sCustomersDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                Else

                    GeneralConstants.WriteTransactionLogEntry(sAppName, sFacilitiesDatasetName, sOutLinkFN, CStr(False), "", sCustomersDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sAppName, True)
            Return 1
        Finally
            ' Both handles are released here on every path. The returned output handle was
            ' disposed separately.
            ReleaseDataset(pInDS)
            ReleaseDataset(pNearDS)
        End Try
    End Function
    ''' <summary>
    ''' Draws spider-diagram links from centres in sCentersDatasetName to destinations in
    ''' sDestDatasetName, pairing records whose sCentersLink and sDestLink attribute values match.
    ''' The cutoff limits the links, and the result is written to sOutFName.
    ''' </summary>
    Public Function SpiderDiagramAttributeLink(ByVal sCentersDatasetName As String, ByVal sDestDatasetName As String, ByVal sOutFName As String, ByVal sCentersLink As String, ByVal sDestLink As String, ByVal dCutOff As Double, Optional ByVal bKeepSourceSref As Boolean = True) As Integer
        Dim sAppName As String = StringDecoder.Decode(59314)
        Dim sAlgOption As String = StringDecoder.Decode(59367)
        Dim sAlgEngine As String = StringDecoder.Decode(2640)
        Dim pInDS As DatasetHandle = Nothing
        Dim pNearDS As DatasetHandle = Nothing
        Try
            Dim bEnvOK As Boolean
            Dim bEnvReady As Boolean
            Dim bLicenseReported As Boolean
            Dim sMessage As String = String.Empty
            pInDS = DatasetHandle.OpenDataset(sCentersDatasetName, "")
            If pInDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If
            ' The destination dataset opens only after the centres dataset. The second
            ' open-failure message tells the two apart in the log.
            pNearDS = DatasetHandle.OpenDataset(sDestDatasetName, "")
            If pNearDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(52039) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If

            ' The centres dataset type is read before the licence check; no later statement in
            ' this function reads it.
            Dim sCentersGeoType As String = DatasetKind.GetDatasetType(pInDS)

            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseReported = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bEnvOK = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Under the extension tier, both the centres and destination layers must
                        ' have 100 features or fewer.
                        If pInDS.ActiveLayer.GetFeatureCount(1) > 100 Or pNearDS.ActiveLayer.GetFeatureCount(1) > 100 Then
                            sMessage = StringDecoder.Decode(55755)
                            bEnvOK = False
                        Else
                            bEnvOK = True
                        End If
                    Else
                        sMessage = StringDecoder.Decode(55866)
                        bEnvOK = False
                    End If

                Else
                    bEnvOK = True

                End If
            End If

            If bEnvOK Then
                ' Only a single output name is checked here.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = StringDecoder.Decode(55887)
                    bEnvOK = False
                Else
                    bEnvOK = True
                End If
            End If

            bEnvReady = EnvironmentSetup.InitializeEnvironment()
            bEnvReady = EnvironmentSetup.InitializeEnvironment()

            If bEnvOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sAppName, True)
                ' The two link field names are passed unchanged, and the cutoff stays a Double. An
                ' empty or unmatched field name is handled inside ABSpiderDiagramAttributeLink.
                Dim pOutDS As DatasetHandle = AttributeTransferTool.ABSpiderDiagramAttributeLink(pInDS, pNearDS, sOutFName, sCentersLink, sDestLink, dCutOff, sAlgOption, sAlgEngine, bKeepSourceSref)
                If Not pOutDS Is Nothing Then
                    pOutDS.ActiveLayer.Dispose()
                    pOutDS.Dataset.Dispose()
                    ' The centres dataset is the primary input in the transaction entry, and the
                    ' destination dataset fills the last field.
                    GeneralConstants.WriteTransactionLogEntry(sAppName, sCentersDatasetName, sOutFName, CStr(True), "", sDestDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                Else

                    GeneralConstants.WriteTransactionLogEntry(sAppName, sCentersDatasetName, sOutFName, CStr(False), "", sDestDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sAppName, True)
            Return 1
        Finally
            ReleaseDataset(pInDS)
            ReleaseDataset(pNearDS)
        End Try
    End Function
    ''' <summary>
    ''' Draws spider-diagram links from each centre to destinations within the cutoff, with no
    ''' attribute matching. It follows the same gate and logging order as
    ''' SpiderDiagramAttributeLink.
    ''' </summary>
    Public Function SpiderDiagram(ByVal sCentersDatasetName As String, ByVal sDestDatasetName As String, ByVal sOutFName As String, ByVal dCutOff As Double, Optional ByVal bKeepSourceSref As Boolean = True) As Integer
        Dim sAppName As String = StringDecoder.Decode(59426)
        Dim sAlgOption As String = StringDecoder.Decode(59453)
        Dim sAlgEngine As String = StringDecoder.Decode(2640)
        Dim pInDS As DatasetHandle = Nothing
        Dim pNearDS As DatasetHandle = Nothing
        Try
            Dim bEnvOK As Boolean
            Dim bEnvReady As Boolean
            Dim bLicenseReported As Boolean
            Dim sMessage As String = String.Empty
            pInDS = DatasetHandle.OpenDataset(sCentersDatasetName, "")
            If pInDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If
            pNearDS = DatasetHandle.OpenDataset(sDestDatasetName, "")
            If pNearDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(52039) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If

            ' As in the attribute-link variant, this type is read before the licence check and not
            ' read by any later statement.
            Dim sCentersGeoType As String = DatasetKind.GetDatasetType(pInDS)

            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseReported = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bEnvOK = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Both layers are counted under the extension tier. A centres layer with
                        ' 101 features blocks the run even if the destination layer is small.
                        If pInDS.ActiveLayer.GetFeatureCount(1) > 100 Or pNearDS.ActiveLayer.GetFeatureCount(1) > 100 Then
                            sMessage = StringDecoder.Decode(55755)
                            bEnvOK = False
                        Else
                            bEnvOK = True
                        End If
                    Else
                        sMessage = StringDecoder.Decode(55866)
                        bEnvOK = False
                    End If

                Else
                    bEnvOK = True

                End If
            End If

            If bEnvOK Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = StringDecoder.Decode(55887)
                    bEnvOK = False
                Else
                    bEnvOK = True
                End If
            End If

            bEnvReady = EnvironmentSetup.InitializeEnvironment()
            bEnvReady = EnvironmentSetup.InitializeEnvironment()

            If bEnvOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sAppName, True)
                ' Unlike the attribute-link variant, the cutoff is narrowed to Single here, so the
                ' two spider functions can round the same dCutOff differently.
                Dim pOutDS As DatasetHandle = AttributeTransferTool.ABSpiderDiagram(pInDS, pNearDS, sOutFName, CSng(dCutOff), sAlgOption, sAlgEngine, bKeepSourceSref)
                If Not pOutDS Is Nothing Then
                    pOutDS.ActiveLayer.Dispose()
                    pOutDS.Dataset.Dispose()
                    ' The result is recorded with CStr(True) only after the output handle's layer
                    ' and dataset are disposed.
                    GeneralConstants.WriteTransactionLogEntry(sAppName, sCentersDatasetName, sOutFName, CStr(True), "", sDestDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                Else

                    GeneralConstants.WriteTransactionLogEntry(sAppName, sCentersDatasetName, sOutFName, CStr(False), "", sDestDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sAppName, True)
            Return 1
        Finally
            ReleaseDataset(pInDS)
            ReleaseDataset(pNearDS)
        End Try
    End Function
    ''' <summary>
    ''' Removes duplicate features from sSourceDatasetName and writes the result to sOutFName. An
    ''' optional reference dataset is passed to the chosen routine. The source dataset type picks
    ''' the routine and must match the reference type when a reference is given.
    ''' </summary>
    Public Function RemoveDuplicates(ByVal sSourceDatasetName As String, ByVal sOutFName As String, Optional ByVal sReferenceDatasetName As String = "") As Integer
        Dim sAppName As String = StringDecoder.Decode(59482)
        Dim sAlgOption As String = StringDecoder.Decode(59515)
        Dim sAlgEngine As String = StringDecoder.Decode(2640)
        Dim pSourceDS As DatasetHandle = Nothing
        Dim pReferenceDS As DatasetHandle = Nothing
        Try
            Dim bEnvOK As Boolean
            Dim bEnvReady As Boolean
            Dim bLicenseReported As Boolean
            Dim sMessage As String = String.Empty
            pSourceDS = DatasetHandle.OpenDataset(sSourceDatasetName, "")
            If pSourceDS Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                Return 1
            End If

            ' The source type is read once and used twice: to compare with the reference type and
            ' to choose the removal routine.
            Dim sSourceDatasetType As String = DatasetKind.GetDatasetType(pSourceDS)

            ' Trim means a name of only spaces counts as no reference. For example, "   " skips
            ' the open and leaves pReferenceDS Nothing.
            If Trim(sReferenceDatasetName) <> String.Empty Then
                pReferenceDS = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
                ' A reference that fails to open is only logged. Processing continues as if no
                ' reference were given, so the type comparison below is skipped.
                If pReferenceDS Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(59550) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                End If
            Else
                pReferenceDS = Nothing
            End If

            If Not pReferenceDS Is Nothing Then
                Dim sReferenceDatasetType As String = DatasetKind.GetDatasetType(pReferenceDS)

                ' A reference must have the same dataset type as the source. A mismatch returns 1
                ' before the licence check and is not recorded by WriteTransactionLogEntry.
                If sSourceDatasetType <> sReferenceDatasetType Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(59625) & NativeMethods.GetLastErrorMessage(), sAppName, False)
                    Return 1
                End If
            End If


            LicenseChecker.RefreshLicense()
            If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
                bLicenseReported = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bEnvOK = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Only the source layer is counted under the extension tier. The reference
                        ' dataset has no size limit.
                        If pSourceDS.ActiveLayer.GetFeatureCount(1) > 100 Then
                            sMessage = StringDecoder.Decode(55755)
                            bEnvOK = False
                        Else
                            bEnvOK = True
                        End If
                    Else
                        sMessage = StringDecoder.Decode(55866)
                        bEnvOK = False
                    End If

                Else
                    bEnvOK = True

                End If
            End If

            If bEnvOK Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = StringDecoder.Decode(55887)
                    bEnvOK = False
                Else
                    bEnvOK = True
                End If
            End If

            bEnvReady = EnvironmentSetup.InitializeEnvironment()
            bEnvReady = EnvironmentSetup.InitializeEnvironment()

            If bEnvOK Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sAppName, True)
                Dim pOutDS As DatasetHandle
                ' When the source type equals the decoded entry, the KeyValueSelectors routine
                ' runs with a fixed 0 argument. Every other type goes to the DuplicateRemovalTool
                ' routine. Both routines receive pReferenceDS, which may be Nothing.
                If sSourceDatasetType = StringDecoder.Decode(324) Then
                    pOutDS = KeyValueSelectors.ABRemoveDuplicatesLinearFeatures(pSourceDS, sOutFName, 0, sAlgOption, pReferenceDS)
                Else
                    pOutDS = DuplicateRemovalTool.ABRemoveDuplicatesPolygonFeatures(pSourceDS, sOutFName, sAlgOption, pReferenceDS)
                End If
                If Not pOutDS Is Nothing Then
                    pOutDS.ActiveLayer.Dispose()
                    pOutDS.Dataset.Dispose()
                    ' sReferenceDatasetName is recorded as given, even when it was blank or its
                    ' open failed, so the entry can name a reference that was not used.
                    GeneralConstants.WriteTransactionLogEntry(sAppName, sSourceDatasetName, sOutFName, CStr(True), "", sReferenceDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sAppName, sSourceDatasetName, sOutFName, CStr(False), "", sReferenceDatasetName)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMessage, sAppName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1
            End If

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sAppName, True)
            Return 1
        Finally
            ' pReferenceDS may be Nothing here if no reference was named or its open failed.
            ' ReleaseDataset receives it either way.
            ReleaseDataset(pSourceDS)
            ReleaseDataset(pReferenceDS)
        End Try
    End Function


End Class
End Namespace
