' Wraps polygon smoothing (Bezier, B-spline and tension), snapping, partitioning by lines,
' triangulation and two network-cost builders behind one shared gatekeeping sequence. The polygon
' methods open the input with DatasetHandle and require the polygon geometry type; they then
' correct out-of-range numeric parameters, refresh and test the license, limit input size when the
' license level is not full, and refuse an existing output before calling a worker in
' GeoprocessingTools or PolygonTools. The network methods skip the geometry and output checks and
' hand dataset and field names to MiscConstants. Every method reports 0 for success and otherwise
' 1, except that the network builders return the worker's own code. The reason for the result goes
' to the log file, and a transaction log entry is written once a worker has run. Input handles are
' released in Finally on every path, and output handles are disposed as soon as a worker succeeds.
Imports System.Data.OleDb
Imports OSGeo.OGR
Imports OSGeo.OSR
Imports OSGeo.GDAL
Imports AlneRix
Imports etnetwork
Imports MelroDor
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun
    ''' <summary>
    ''' Runs Bezier smoothing on a polygon dataset and writes the result to sOutFName, returning 0
    ''' on success and 1 on any refusal, failure or exception. dDensify and dGeneralize default to 0
    ''' and reach the worker unchanged; iSmoothness is the only argument range-checked here.
    ''' </summary>
    Public Function SmoothPolygonsBezier(ByVal sInDatasetName As String,
                                         ByVal sOutFName As String,
                                         ByVal iSmoothness As Integer, Optional dDensify As Double = 0, Optional dGeneralize As Double = 0) As Integer
        Dim sProcName As String = "SmoothPolygons"
        Dim sIAm As String = ""
        Dim sErrDescription As String = ""

        Dim bCheck As Boolean = False

        Dim bStartEdit As Boolean = False
        ' The input handle is declared outside Try so that Finally can release it whatever path is
        ' taken, including an exception thrown before it is assigned.
        Dim pDS As DatasetHandle = Nothing

        Try
            Dim sMsg As String = String.Empty
            ' An input that cannot be opened, or whose geometry type is not sLABELPOLYLAY, returns 1
            ' at once. The native error stack is added to the logged text.
            pDS = DatasetHandle.OpenDataset(sInDatasetName, "")

            ' This early Return skips the license checks, the transaction log entry and the empty
            ' closing log entry, and it logs with the flag False rather than True. Finally still
            ' runs, so ReleaseDataset receives pDS even when it is Nothing.
            If pDS Is Nothing Then
                sErrDescription = cGWUtil.bFERR_OpeningInDs & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            ' Only datasets whose geometry type equals sLABELPOLYLAY (polygons) are accepted.
            If DatasetKind.GetGeometryType(pDS) <> sLABELPOLYLAY Then
                ' This check reads pDS, so it must stay after the Nothing test above. Returning
                ' here leaves the same log footprint as an open failure, with only the error text
                ' written.
                sErrDescription = cGWUtil.bFERR_InvalidGeomType & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            ' An out-of-range value is replaced, not clamped: 25 becomes 3 rather than 20, and 1
            ' also becomes 3. Both bounds are inclusive, so 2 and 20 pass unchanged. The
            ' replacement is logged but never stops the run.
            If iSmoothness < 2 Or iSmoothness > 20 Then
                sMsg = bALG_BadSmoothnessValueUsingDefault
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                iSmoothness = 3
            End If

            ' The refresh comes before the three CountBuffer reads and the license-level query
            ' below, so those reads see whatever state the refresh leaves.
            Call LicenseChecker.RefreshLicense()

            ' The run may continue only when twice CountBuffer(5) plus CountBuffer(2) plus
            ' CountBuffer(9) equals exactly 10. For example, counts of 3, 2 and 2 give 6 + 2 + 2 =
            ' 10 and pass, while 4, 2 and 2 give 12 and fail. On failure the problem is reported
            ' through LicenseChecker and the trial-version text becomes the reason.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bEnabled As Boolean = LicenseChecker.ReportLicenseProblem(enuMODID.rtView)
                sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                bCheck = False
            Else
                'check the size of the input dataset  - see if under the 100 features
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    ' Without a full license level, the extension flag decides the outcome.
                    ' Without the extension the run is refused outright. With it, the input may
                    ' hold at most 100 features, so 100 passes and 101 is refused with the
                    ' group-limit message.
                    If LicenseState.HasExtension Then
                        ' GetFeatureCount(1) asks OGR to compute the count even when the driver
                        ' cannot report it cheaply, so a large input may be scanned completely
                        ' just to test the limit.
                        Dim iFeatures As Long = pDS.ActiveLayer.GetFeatureCount(1)
                        If iFeatures > 100 Then
                            sErrDescription = cGWUtil.bFORM_NotValidTrialVersion_Group100
                            bCheck = False
                        Else
                            bCheck = True
                        End If
                    Else
                        sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                        bCheck = False
                    End If
                Else
                    bCheck = True
                End If
            End If

            ' The existence test runs only after the license checks have passed, so
            ' sErrDescription keeps the first reason found and an existing output never replaces a
            ' license message. The worker is never asked to overwrite an existing dataset.
            If bCheck Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sErrDescription = cGVUtil.bVEC_DatasetAlreadyExists
                    bCheck = False
                Else
                    bCheck = True
                End If
            End If

            ' Environment setup runs after all checks and before the worker, whether or not bCheck
            ' is set.
            bStartEdit = EnvironmentSetup.InitializeEnvironment()
            bStartEdit = EnvironmentSetup.InitializeEnvironment()

            If bCheck = True Then
                ' Every method in this class logs this same start message before its worker runs,
                ' so only sProcName tells the runs apart in the log.
                sMsg = bALG_runingSmoothPolygons
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                ' Both numeric slots after the third argument receive iSmoothness. In the B-spline
                ' and tension versions the second slot carries their own parameter and the third
                ' argument names the method.
                Dim pOutPolyDS As DatasetHandle = GeoprocessingTools.bSmoothPolygons(pDS, sOutFName, etVecDSI.cgADSITypeName, iSmoothness, iSmoothness, dDensify, dGeneralize)

                ' A handle that is not Nothing is the worker's only success signal. The layer is
                ' disposed before its dataset because an OGR layer belongs to the dataset that
                ' opened it. The caller gets back only the return code and the file at sOutFName.
                If Not (pOutPolyDS Is Nothing) Then
                    pOutPolyDS.ActiveLayer.Dispose()
                    pOutPolyDS.Dataset.Dispose()

                    ' The entry records the procedure, both dataset names and the text from
                    ' CStr(True). Such entries are written only after the worker has been called,
                    ' never for refusals made before it.
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(True), "", "")

                    sMsg = bALG_SmoothPolygonsSuccesOp
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    ' An empty entry with no procedure name follows the outcome message on both
                    ' worker paths and on the refusal path below.
                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 0
                Else
                    ' Every check passed to reach this branch, so sErrDescription is still empty
                    ' and the logged failure text is the failure prefix alone.
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(False), "", "")

                    sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 1
                End If

            Else
                ' Refusals from the license gate, the feature limit or an existing output end
                ' here. The message joins the failure prefix with the reason set above, and no
                ' transaction entry is written because the worker never ran.
                sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                sMsg = ""
                bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                Return 1
            End If

        Catch ex As System.Exception
            Dim sMsg As String
            ' An exception from the native libraries or from the feature count is logged with the
            ' native error text appended and reported as 1. No transaction entry or empty closing
            ' entry is written on this path.
            sMsg = (ex.Message & NativeMethods.GetLastErrorMessage())
            Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
            Return 1

        Finally
            ' Finally runs after every Return in Try, so the input handle is released on each
            ' path. The output handle was already disposed above and is not touched here.
            ReleaseDataset(pDS)
        End Try

    End Function
    ''' <summary>
    ''' Runs B-spline smoothing with the same gate sequence as the Bezier version, adding a range
    ''' check on iFreedom. The return code follows the same convention: 0 only when the worker hands
    ''' back a dataset, and 1 in every other case.
    ''' </summary>
    Public Function SmoothPolygonsBSpline(ByVal sInDatasetName As String,
                                          ByVal sOutFName As String,
                                          ByVal iSmoothness As Integer,
                                          ByVal iFreedom As Integer, Optional dDensify As Double = 0, Optional dGeneralize As Double = 0) As Integer
        Dim sProcName As String = "SmoothPolygonsBSpline"
        Dim sIAm As String = ""
        Dim sErrDescription As String = ""

        Dim bCheck As Boolean = False

        Dim bStartEdit As Boolean = False
        Dim pDS As DatasetHandle = Nothing

        Try
            Dim sMsg As String = String.Empty
            pDS = DatasetHandle.OpenDataset(sInDatasetName, "")

            ' As in every polygon method, an unopenable input ends the call before any parameter
            ' is checked.
            If pDS Is Nothing Then
                sErrDescription = cGWUtil.bFERR_OpeningInDs & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            If DatasetKind.GetGeometryType(pDS) <> sLABELPOLYLAY Then
                sErrDescription = cGWUtil.bFERR_InvalidGeomType & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            ' Smoothness follows the same rule as in the other smoothing methods: 2 through 20
            ' pass unchanged, and anything else becomes 3.
            If iSmoothness < 2 Or iSmoothness > 20 Then
                sMsg = bALG_BadSmoothnessValueUsingDefault
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                iSmoothness = 3
            End If

            ' Freedom values 3 through 10 pass. Anything else, such as 2 or 11, becomes 5 and is
            ' logged. Both replacements happen before the license gate, so they appear in the log
            ' even when the run is refused afterwards.
            If iFreedom < 3 Or iFreedom > 10 Then
                sMsg = bALG_BadFreedomValueUsingDefault
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                iFreedom = 5
            End If

            Call LicenseChecker.RefreshLicense()

            ' This is the same weighted-sum gate as in the Bezier method. It must hold before the
            ' license level is consulted at all, and failing it also triggers the license-problem
            ' report.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bEnabled As Boolean = LicenseChecker.ReportLicenseProblem(enuMODID.rtView)
                sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                bCheck = False
            Else
                'check the size of the input dataset  - see if under the 100 features
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Only the polygon input counts against the 100-feature limit here.
                        Dim iFeatures As Long = pDS.ActiveLayer.GetFeatureCount(1)
                        If iFeatures > 100 Then
                            sErrDescription = cGWUtil.bFORM_NotValidTrialVersion_Group100
                            bCheck = False
                        Else
                            bCheck = True
                        End If
                    Else
                        sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                        bCheck = False
                    End If
                Else
                    bCheck = True
                End If
            End If

            ' The output name is tested only after the license and size checks have succeeded,
            ' keeping the earlier reason when they fail.
            If bCheck Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sErrDescription = cGVUtil.bVEC_DatasetAlreadyExists
                    bCheck = False
                Else
                    bCheck = True
                End If
            End If

            bStartEdit = EnvironmentSetup.InitializeEnvironment()
            bStartEdit = EnvironmentSetup.InitializeEnvironment()

            If bCheck = True Then
                sMsg = bALG_runingSmoothPolygons
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                ' iFreedom goes in the slot after smoothness, where the Bezier version passes
                ' smoothness again; the method name tells the worker to make a B-spline.
                Dim pOutPolyDS As DatasetHandle = GeoprocessingTools.bSmoothPolygons(pDS, sOutFName, cGeomSmoothedBySpline, iSmoothness, iFreedom, dDensify, dGeneralize)

                ' Success logs the same constant as the other polygon methods; the transaction
                ' entry's sProcName is what identifies this run as B-spline smoothing.
                If Not (pOutPolyDS Is Nothing) Then
                    pOutPolyDS.ActiveLayer.Dispose()
                    pOutPolyDS.Dataset.Dispose()

                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(True), "", "")

                    sMsg = bALG_SmoothPolygonsSuccesOp
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 0
                Else
                    ' A Nothing handle from the worker is recorded as a False transaction and
                    ' returns 1 with the bare failure prefix, since no reason was set on this
                    ' path.
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(False), "", "")

                    sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 1
                End If

            Else
                sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                sMsg = ""
                bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                Return 1
            End If

        Catch ex As System.Exception
            Dim sMsg As String
            sMsg = (ex.Message & NativeMethods.GetLastErrorMessage())
            Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
            Return 1

        Finally
            ' The single input handle is released here, and the output was disposed in the success
            ' branch.
            ReleaseDataset(pDS)
        End Try

    End Function

    ''' <summary>
    ''' Runs tension smoothing with the shared gate sequence, adding a range check on iTension
    ''' before the license gate.
    ''' </summary>
    Public Function SmoothPolygonsTSpline(ByVal sInDatasetName As String,
                                          ByVal sOutFName As String,
                                          ByVal iSmoothness As Integer,
                                          ByVal iTension As Integer, Optional dDensify As Double = 0, Optional dGeneralize As Double = 0) As Integer
        Dim sProcName As String = "SmoothPolygonsTSpline"
        Dim sIAm As String = ""
        Dim sErrDescription As String = ""

        Dim bCheck As Boolean = False

        Dim bStartEdit As Boolean = False
        Dim pDS As DatasetHandle = Nothing

        Try
            Dim sMsg As String = String.Empty
            pDS = DatasetHandle.OpenDataset(sInDatasetName, "")

            If pDS Is Nothing Then
                sErrDescription = cGWUtil.bFERR_OpeningInDs & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            If DatasetKind.GetGeometryType(pDS) <> sLABELPOLYLAY Then
                sErrDescription = cGWUtil.bFERR_InvalidGeomType & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            ' The shared smoothness rule applies: values outside 2 through 20 become 3.
            If iSmoothness < 2 Or iSmoothness > 20 Then
                sMsg = bALG_BadSmoothnessValueUsingDefault
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                iSmoothness = 3
            End If

            ' Tension values 1 through 100 pass. Zero, negative values and anything above 100
            ' become 10, so a caller passing 0 gets tension 10 and a log entry rather than a
            ' refusal.
            If iTension < 1 Or iTension > 100 Then
                sMsg = bALG_BadTensionValueUsingDefault
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                iTension = 10
            End If

            Call LicenseChecker.RefreshLicense()

            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bEnabled As Boolean = LicenseChecker.ReportLicenseProblem(enuMODID.rtView)
                sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                bCheck = False
            Else
                'check the size of the input dataset  - see if under the 100 features
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The count is taken on the active layer of the polygon input only.
                        Dim iFeatures As Long = pDS.ActiveLayer.GetFeatureCount(1)
                        If iFeatures > 100 Then
                            sErrDescription = cGWUtil.bFORM_NotValidTrialVersion_Group100
                            bCheck = False
                        Else
                            bCheck = True
                        End If
                    Else
                        sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                        bCheck = False
                    End If
                Else
                    bCheck = True
                End If
            End If

            If bCheck Then
                ' An existing output at sOutFName refuses the run with the dataset-exists message
                ' instead of overwriting it.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sErrDescription = cGVUtil.bVEC_DatasetAlreadyExists
                    bCheck = False
                Else
                    bCheck = True
                End If
            End If

            bStartEdit = EnvironmentSetup.InitializeEnvironment()
            bStartEdit = EnvironmentSetup.InitializeEnvironment()

            If bCheck = True Then
                sMsg = bALG_runingSmoothPolygons
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                ' cGeomSmoothedByTension selects the method, and iTension takes the slot that
                ' holds iFreedom in the B-spline version.
                Dim pOutPolyDS As DatasetHandle = GeoprocessingTools.bSmoothPolygons(pDS, sOutFName, cGeomSmoothedByTension, iSmoothness, iTension, dDensify, dGeneralize)

                If Not (pOutPolyDS Is Nothing) Then
                    pOutPolyDS.ActiveLayer.Dispose()
                    pOutPolyDS.Dataset.Dispose()

                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(True), "", "")

                    sMsg = bALG_SmoothPolygonsSuccesOp
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 0
                Else
                    ' Worker failure is logged the same way as in the other smoothing methods,
                    ' with a False transaction entry and return code 1.
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(False), "", "")

                    sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 1
                End If

            Else
                sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                sMsg = ""
                bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                Return 1
            End If

        Catch ex As System.Exception
            Dim sMsg As String
            sMsg = (ex.Message & NativeMethods.GetLastErrorMessage())
            Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
            Return 1

        Finally
            ' Release happens here on every exit, including the exception path.
            ReleaseDataset(pDS)
        End Try

    End Function

    ''' <summary>
    ''' Snaps a polygon dataset against a reference dataset and writes the result to sOutFName.
    ''' dSnapTol, sSnapWhat, sSnapToWhat and bSnapToZ are passed to the worker without being checked
    ''' here. sReferenceDatasetName carries no ByVal keyword, but Visual Basic passes by value by
    ''' default.
    ''' </summary>
    Public Function SnapPolygons(ByVal sInDatasetName As String,
                                 sReferenceDatasetName As String,
                                 ByVal sOutFName As String,
                                 ByVal dSnapTol As Double,
                                 ByVal sSnapWhat As String,
                                 ByVal sSnapToWhat As String,
                                 Optional ByVal bSnapToZ As Boolean = False) As Integer
        ' Log and transaction entries from this method carry this tag, which is the same text the
        ' Bezier method writes.
        Dim sProcName As String = "SmoothPolygons"
        Dim sIAm As String = ""
        Dim sErrDescription As String = ""

        Dim bCheck As Boolean = False

        Dim bStartEdit As Boolean = False
        Dim pDS As DatasetHandle = Nothing
        ' The reference handle is released in Finally alongside the input. When the call returns
        ' before the reference is opened, pRefDs is still Nothing at that point.
        Dim pRefDs As DatasetHandle = Nothing

        Try
            Dim sMsg As String = String.Empty
            pDS = DatasetHandle.OpenDataset(sInDatasetName, "")

            If pDS Is Nothing Then
                sErrDescription = cGWUtil.bFERR_OpeningInDs & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            If DatasetKind.GetGeometryType(pDS) <> sLABELPOLYLAY Then
                sErrDescription = cGWUtil.bFERR_InvalidGeomType & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            ' The reference dataset must open, but its geometry type is only read here and not
            ' compared with any expected layer.
            pRefDs = DatasetHandle.OpenDataset(sReferenceDatasetName, "")

            ' A reference that fails to open logs the same opening error as the input, so the log
            ' text alone does not say which of the two datasets failed.
            If pRefDs Is Nothing Then
                sErrDescription = cGWUtil.bFERR_OpeningInDs & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            Dim sRefLayerName As String
            sRefLayerName = DatasetKind.GetGeometryType(pRefDs)

            Call LicenseChecker.RefreshLicense()

            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bEnabled As Boolean = LicenseChecker.ReportLicenseProblem(enuMODID.rtView)
                sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                bCheck = False
            Else
                'check the size of the input dataset  - see if under the 100 features
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        Dim iFeatures As Long = pDS.ActiveLayer.GetFeatureCount(1)
                        Dim iRefFeatures As Long = pRefDs.ActiveLayer.GetFeatureCount(1)
                        ' Either dataset above 100 features refuses the run. For example, 50 input
                        ' features and 150 reference features fail. Or evaluates both sides, so
                        ' both counts are always taken on this path.
                        If iFeatures > 100 Or iRefFeatures > 100 Then
                            sErrDescription = cGWUtil.bFORM_NotValidTrialVersion_Group100
                            bCheck = False
                        Else
                            bCheck = True
                        End If
                    Else
                        sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                        bCheck = False
                    End If
                Else
                    bCheck = True
                End If
            End If

            If bCheck Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sErrDescription = cGVUtil.bVEC_DatasetAlreadyExists
                    bCheck = False
                Else
                    bCheck = True
                End If
            End If

            bStartEdit = EnvironmentSetup.InitializeEnvironment()
            bStartEdit = EnvironmentSetup.InitializeEnvironment()

            If bCheck = True Then
                sMsg = bALG_runingSmoothPolygons
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                ' The worker receives both open handles, not dataset names, so the handles must
                ' stay open until it returns; they are released only in Finally.
                Dim pOutPolyDS As DatasetHandle = GeoprocessingTools.bSnapPolygons(pDS, pRefDs, sOutFName, dSnapTol, sSnapWhat, sSnapToWhat, bSnapToZ)

                If Not (pOutPolyDS Is Nothing) Then
                    pOutPolyDS.ActiveLayer.Dispose()
                    pOutPolyDS.Dataset.Dispose()

                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(True), "", "")

                    sMsg = bALG_SmoothPolygonsSuccesOp
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 0
                Else
                    ' The failure branch logs the shared failure prefix without any reason text,
                    ' because sErrDescription is empty once every check has passed.
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(False), "", "")

                    sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 1
                End If

            Else
                sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                sMsg = ""
                bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                Return 1
            End If

        Catch ex As System.Exception
            Dim sMsg As String
            sMsg = (ex.Message & NativeMethods.GetLastErrorMessage())
            Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
            Return 1

        Finally
            ReleaseDataset(pDS)
            ' Both handles are released, in input-then-reference order, on every exit.
            ReleaseDataset(pRefDs)
        End Try

    End Function

    ''' <summary>
    ''' Partitions the polygon input with a line reference dataset and writes the result to
    ''' sOutFName, using the same return convention as the other polygon methods.
    ''' </summary>
    Public Function PartitionPolygonsWithPolylines(ByVal sInDatasetName As String,
                                                   sReferenceDatasetName As String,
                                                   ByVal sOutFName As String) As Integer
        Dim sProcName As String = "PartitionPolygons"
        Dim sIAm As String = ""
        Dim sErrDescription As String = ""

        Dim bCheck As Boolean = False

        Dim bStartEdit As Boolean = False
        Dim pDS As DatasetHandle = Nothing
        Dim pRefDs As DatasetHandle = Nothing

        Try
            Dim sMsg As String = String.Empty
            pDS = DatasetHandle.OpenDataset(sInDatasetName, "")

            If pDS Is Nothing Then
                sErrDescription = cGWUtil.bFERR_OpeningInDs & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            If DatasetKind.GetGeometryType(pDS) <> sLABELPOLYLAY Then
                sErrDescription = cGWUtil.bFERR_InvalidGeomType & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            pRefDs = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            ' The reference must open before its geometry type can be checked. On failure the same
            ' opening message as for the input is logged.
            If pRefDs Is Nothing Then
                sErrDescription = cGWUtil.bFERR_OpeningInDs & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            ' The reference dataset must have the sWSHLINKSLAY geometry type (lines). Any other layer,
            ' including a second polygon layer, is refused as the wrong geometry type.
            If DatasetKind.GetGeometryType(pRefDs) <> sWSHLINKSLAY Then
                sErrDescription = cGWUtil.bFERR_InvalidGeomType & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            Call LicenseChecker.RefreshLicense()

            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bEnabled As Boolean = LicenseChecker.ReportLicenseProblem(enuMODID.rtView)
                sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                bCheck = False
            Else
                'check the size of the input dataset  - see if under the 100 features
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Only the polygon input is counted; the line dataset may be any size,
                        ' unlike in SnapPolygons, where both inputs are limited.
                        Dim iFeatures As Long = pDS.ActiveLayer.GetFeatureCount(1)
                        If iFeatures > 100 Then
                            sErrDescription = cGWUtil.bFORM_NotValidTrialVersion_Group100
                            bCheck = False
                        Else
                            bCheck = True
                        End If
                    Else
                        sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                        bCheck = False
                    End If
                Else
                    bCheck = True
                End If
            End If

            If bCheck Then
                ' The output check follows the license gate, as in the other methods, so an
                ' existing dataset is reported only when the license allowed the run.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sErrDescription = cGVUtil.bVEC_DatasetAlreadyExists
                    bCheck = False
                Else
                    bCheck = True
                End If
            End If

            bStartEdit = EnvironmentSetup.InitializeEnvironment()
            bStartEdit = EnvironmentSetup.InitializeEnvironment()

            If bCheck = True Then
                sMsg = bALG_runingSmoothPolygons
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                ' The worker takes both open handles plus the output name. Its Nothing or
                ' non-Nothing result decides the return code below.
                Dim pOutPolyDS As DatasetHandle = GeoprocessingTools.bPartitionPolygons(pDS, pRefDs, sOutFName)

                If Not (pOutPolyDS Is Nothing) Then
                    pOutPolyDS.ActiveLayer.Dispose()
                    pOutPolyDS.Dataset.Dispose()

                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(True), "", "")

                    sMsg = bALG_SmoothPolygonsSuccesOp
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(False), "", "")

                    sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 1
                End If

            Else
                sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                sMsg = ""
                bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                Return 1
            End If

        Catch ex As System.Exception
            Dim sMsg As String
            sMsg = (ex.Message & NativeMethods.GetLastErrorMessage())
            Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
            Return 1

        Finally
            ReleaseDataset(pDS)
            ' Both handles are released here, whether the call ended early, through the worker or
            ' through an exception.
            ReleaseDataset(pRefDs)
        End Try

    End Function

    ''' <summary>
    ''' Runs PolygonTools.bTriangulatePolygons on a polygon dataset. There are no numeric
    ''' parameters, so after the geometry check the flow goes straight to the license gate.
    ''' </summary>
    Public Function TriangulatePolygons(ByVal sInDatasetName As String,
                                        ByVal sOutFName As String) As Integer
        Dim sProcName As String = "TriangulatePolygons"
        Dim sIAm As String = ""
        Dim sErrDescription As String = ""

        Dim bCheck As Boolean = False

        Dim bStartEdit As Boolean = False
        Dim pDS As DatasetHandle = Nothing

        Try
            Dim sMsg As String = String.Empty
            pDS = DatasetHandle.OpenDataset(sInDatasetName, "")

            If pDS Is Nothing Then
                sErrDescription = cGWUtil.bFERR_OpeningInDs & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            If DatasetKind.GetGeometryType(pDS) <> sLABELPOLYLAY Then
                sErrDescription = cGWUtil.bFERR_InvalidGeomType & NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sErrDescription, sProcName, False)

                Return 1
            End If

            Call LicenseChecker.RefreshLicense()

            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bEnabled As Boolean = LicenseChecker.ReportLicenseProblem(enuMODID.rtView)
                sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                bCheck = False
            Else
                'check the size of the input dataset  - see if under the 100 features
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The trial-size rule is the same 100-feature limit applied to the single
                        ' input.
                        Dim iFeatures As Long = pDS.ActiveLayer.GetFeatureCount(1)
                        If iFeatures > 100 Then
                            sErrDescription = cGWUtil.bFORM_NotValidTrialVersion_Group100
                            bCheck = False
                        Else
                            bCheck = True
                        End If
                    Else
                        sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                        bCheck = False
                    End If
                Else
                    bCheck = True
                End If
            End If

            If bCheck Then
                ' Refusal for an existing output happens before the worker is called, so nothing
                ' is written to sOutFName in that case.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sErrDescription = cGVUtil.bVEC_DatasetAlreadyExists
                    bCheck = False
                Else
                    bCheck = True
                End If
            End If

            bStartEdit = EnvironmentSetup.InitializeEnvironment()
            bStartEdit = EnvironmentSetup.InitializeEnvironment()

            If bCheck = True Then
                sMsg = bALG_runingSmoothPolygons
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                ' This worker comes from PolygonTools rather than GeoprocessingTools and takes
                ' only the input handle and the output name.
                Dim pOutPolyDS As DatasetHandle = PolygonTools.bTriangulatePolygons(pDS, sOutFName)

                If Not (pOutPolyDS Is Nothing) Then
                    pOutPolyDS.ActiveLayer.Dispose()
                    pOutPolyDS.Dataset.Dispose()

                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(True), "", "")

                    sMsg = bALG_SmoothPolygonsSuccesOp
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 0
                Else
                    ' A Nothing result is recorded as a False transaction and reported as 1.
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(False), "", "")

                    sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                    bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                    sMsg = ""
                    bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                    Return 1
                End If

            Else
                sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                sMsg = ""
                bchk = GeneralConstants.WriteToLogFile(sMsg, "", False)

                Return 1
            End If

        Catch ex As System.Exception
            Dim sMsg As String
            sMsg = (ex.Message & NativeMethods.GetLastErrorMessage())
            Dim bchk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
            Return 1

        Finally
            ' The only handle opened here is released on every exit.
            ReleaseDataset(pDS)
        End Try

    End Function

    ''' <summary>
    ''' Builds network costs for both travel directions by passing the input and output names and
    ''' five field names to MiscConstants.CalculateNetworkCosts. No geometry-type or existing-output
    ''' check is made here, and the worker's own code is returned instead of a fixed 0 or 1.
    ''' </summary>
    Public Function BuildBidirectionalNetwork(
        ByVal sInDatasetName As String,
        ByVal sOutFName As String,
        ByVal directionField As String,
        ByVal fromLevelField As String,
        ByVal toLevelField As String,
        ByVal FromToCostField As String,
        ByVal ToFromCostField As String) As Integer

        Dim sProcName As String = "BuildBidirectionalNetwork"

        Dim sErrDescription As String = ""
        Dim pRoadsDS As DatasetHandle = Nothing

        Try
            Dim sMsg As String = String.Empty

            ' This handle serves only the feature count on the limited-license path, because the
            ' worker receives sInDatasetName rather than the handle.
            pRoadsDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            Dim bLicensed As Boolean = False
            Call LicenseChecker.RefreshLicense()
            ' This is the same weighted-sum license gate as in the polygon methods; here the
            ' outcome is held in bLicensed.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bEnabled As Boolean = LicenseChecker.ReportLicenseProblem(enuMODID.rtView)
                sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                bLicensed = False
            Else
                'check the size of the input dataset  - see if under the 100 features
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' On the extension path the input may hold at most 100 features; 101 or
                        ' more refuses the run with the group-limit message.
                        Dim iFeatures As Long = pRoadsDS.ActiveLayer.GetFeatureCount(1)
                        If iFeatures > 100 Then
                            sErrDescription = cGWUtil.bFORM_NotValidTrialVersion_Group100
                            bLicensed = False
                        Else
                            bLicensed = True
                        End If
                    Else
                        sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                        bLicensed = False
                    End If
                Else
                    bLicensed = True
                End If
            End If

            Dim bStartEdit As Boolean = EnvironmentSetup.InitializeEnvironment()
            bStartEdit = EnvironmentSetup.InitializeEnvironment()

            If bLicensed Then
                sMsg = bALG_runingSmoothPolygons
                Dim bChk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                ' The field names reach the worker in the order they were received: direction, the
                ' two level fields, then the two cost fields.
                Dim iRet As Integer = MiscConstants.CalculateNetworkCosts(sInDatasetName, sOutFName, directionField,
                    fromLevelField, toLevelField, FromToCostField, ToFromCostField)

                ' A zero result is logged as success. Any other result is logged with the
                ' feature-class creation failure message and a False transaction entry.
                If iRet = 0 Then
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sMsg = bALG_SmoothPolygonsSuccesOp
                    GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                Else
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sMsg = cGVUtil.bVEC_CreateFeatureClassFailure
                    GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                End If

                ' The worker's code is returned unchanged, so callers may receive values other
                ' than 0 and 1 from this method.
                Return iRet
            Else
                sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                GeneralConstants.WriteToLogFile("", "", False)
                ' A license or size refusal returns 1 without calling the worker and without a
                ' transaction entry.
                Return 1
            End If
        Catch ex As System.Exception
            Dim sMsg As String
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            Call GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
            Return 1
        Finally
            ' The handle opened for counting is released here on every exit.
            ReleaseDataset(pRoadsDS)
        End Try
    End Function
    ''' <summary>
    ''' Single-direction counterpart of BuildBidirectionalNetwork that takes one cost field. All
    ''' four field names are optional, default to empty strings and are passed on as they are.
    ''' </summary>
    Public Function BuildSingleDirectionalNetwork(
        ByVal sInDatasetName As String,
        ByVal sOutFName As String,
         Optional ByVal directionField As String = "",
        Optional ByVal fromLevelField As String = "",
        Optional ByVal toLevelField As String = "",
        Optional ByVal CostField As String = "") As Integer

        Dim sProcName As String = "BuildSingleDirectionalNetwork"

        Dim sErrDescription As String = ""
        Dim pRoadsDS As DatasetHandle = Nothing

        Try
            Dim sMsg As String = String.Empty

            pRoadsDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            Dim bLicensed As Boolean = False
            Call LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bEnabled As Boolean = LicenseChecker.ReportLicenseProblem(enuMODID.rtView)
                sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                bLicensed = False
            Else
                'check the size of the input dataset  - see if under the 100 features
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The feature limit uses the handle opened above, the only use of that
                        ' handle in this method.
                        Dim iFeatures As Long = pRoadsDS.ActiveLayer.GetFeatureCount(1)
                        If iFeatures > 100 Then
                            sErrDescription = cGWUtil.bFORM_NotValidTrialVersion_Group100
                            bLicensed = False
                        Else
                            bLicensed = True
                        End If
                    Else
                        sErrDescription = cGWUtil.bFORM_NotValidTrialVersion
                        bLicensed = False
                    End If
                Else
                    bLicensed = True
                End If
            End If

            Dim bStartEdit As Boolean = EnvironmentSetup.InitializeEnvironment()
            bStartEdit = EnvironmentSetup.InitializeEnvironment()

            If bLicensed Then
                sMsg = bALG_runingSmoothPolygons
                Dim bChk = GeneralConstants.WriteToLogFile(sMsg, sProcName, True)

                ' The worker receives CostField first and directionField last, which differs from
                ' this method's parameter order; both signatures must stay in step when either
                ' changes.
                Dim iRet As Integer = MiscConstants.CalculateSingleDirectionalNetworkCosts(sInDatasetName, sOutFName, CostField, fromLevelField, toLevelField, directionField)

                If iRet = 0 Then
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sMsg = bALG_SmoothPolygonsSuccesOp
                    GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                Else
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sMsg = cGVUtil.bVEC_CreateFeatureClassFailure
                    GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                End If

                ' As in the bidirectional version, the worker's own code is returned, so nonzero
                ' values other than 1 can reach the caller.
                Return iRet
            Else
                sMsg = (bALG_SmoothPolygonsFailureOp & sErrDescription)
                GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
                GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If
        Catch ex As System.Exception
            Dim sMsg As String
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            Call GeneralConstants.WriteToLogFile(sMsg, sProcName, True)
            Return 1
        Finally
            ' The counting handle is released here, even when the worker ran or an exception was
            ' caught.
            ReleaseDataset(pRoadsDS)
        End Try
    End Function

End Class
End Namespace
