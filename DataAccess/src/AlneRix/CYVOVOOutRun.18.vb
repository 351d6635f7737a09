' Runs polygon geoprocessing tools on a vector dataset named by path, each through one public
' function that returns 0 on success and 1 on any failure. Every function opens the input, checks
' the license, refuses an output name that already exists, and initialises the environment. It
' then hands the open input to a tool in GeoprocessingTools or PolygonTools and releases the
' output it gets back. Progress, errors and one transaction entry per run go to the log through
' GeneralConstants. A Finally block releases the input dataset on every exit path, including the
' early returns.
Imports System.Runtime.InteropServices
Imports MelroDor
Imports AlneRix.CYVOVOOutRun
Imports GalneVio
Imports OSGeo.OGR
Imports AlneRix.CConstants
Imports AlneRix.DataTypesConversion
Imports MelroDor.CommonConstants
Imports AlneRix.CommonVariablesXChange
Imports DataAccess


Namespace AlneRix
  Partial Public Class CYVOVOOutRun


#Region "Main functions"
    ''' <summary>
    ''' Replaces selected polygons by merging them into a neighbour. Selection is by attribute
    ''' expression or by smallest area or perimeter share, and the neighbour is the one with the
    ''' largest area, perimeter or common border. Each parameter combination is checked before
    ''' General_EliminateGapOrIsland runs. Omitting dRatio leaves it at 0, since Nothing for a
    ''' Double is zero, so percentage selection then fails the range check below.
    ''' </summary>
    Public Function EliminateX(ByVal sInDatasetName As String, _
                               ByVal sOutFName As String, _
                               ByVal sSelectionMethod As String, _
                               ByVal sEliminationMethod As String, _
                               Optional ByVal sExpression As String = "", _
                               Optional ByVal dRatio As Double = Nothing, _
                               Optional ByVal sJoinField As String = "") As Integer
      ' Function name passed to every log call, so log lines can be traced back to this tool.
      Dim sFName As String = "EliminateX"
      ' Declared outside the Try so the Finally block can release whatever was opened, including
      ' Nothing when opening fails.
      Dim ogDSInVect As DatasetHandle = Nothing

      Try
        Dim sErr As String = String.Empty
        ' Opens the input with an empty second argument; a Nothing result is logged with the
        ' native library's last error text.
        ogDSInVect = DatasetHandle.OpenDataset(sInDatasetName, "")
        If ogDSInVect Is Nothing Then
          Call GeneralConstants.WriteToLogFile(ERR_DATASETNOTFOUND & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If
        ' Only vector datasets are accepted; any other kind returns 1 before the license check
        ' runs.
        If DatasetKind.OGRGetDatasetType(ogDSInVect) <> VECTOR_DATASET_TYPE Then
          Call GeneralConstants.WriteToLogFile(ERR_VECTORDATASET & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If

        ' Refreshes license state first, so the level and extension checks below read current
        ' values and not a cached earlier state.
        Call LicenseChecker.RefreshLicense()
        Dim ifeas As Boolean
        ' The weighted sum of the three buffer counts must equal exactly 10 to continue; any other
        ' total takes the basic-features branch at the bottom, which always ends with ifeas False.
        If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10 Then
          'PuntosGratis - Puntos Pagados + Puntos CEE + Puntos de Red >= 0 (10)
          If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
            ' Without a full license, the run is only feasible with the extension and a small
            ' input layer; a full license skips the feature count entirely.
            If LicenseState.HasExtension Then
              ' Poner aquí el control de nº de parcelas, ang de giro
              Dim lFeatureNo As Long = ogDSInVect.ActiveLayer.GetFeatureCount(1)
              ' GetFeatureCount(1) asks OGR to count features even when the count is expensive to
              ' get. A layer of 100 features passes and one of 101 is rejected.
              If (lFeatureNo > 100) Then
                sErr = "Catograma layer should have less than 100 features"
                ifeas = False
              Else
                ifeas = True
              End If
            Else
              sErr = "License extension not available"
              ifeas = False
            End If
          Else
            ifeas = True
          End If
        Else
          ' Lets the license checker report the missing feature. Its return value does not decide
          ' the outcome, because ifeas is set to False two lines later.
          ifeas = LicenseChecker.ReportLicenseProblem(K_BASIC_FEA_OGIS)
          sErr = "No OGIS Basic Features"
          ifeas = False
        End If

        ' Refuses to overwrite: an existing output name makes the run infeasible, and
        ' ERR_OUTDATASETEXIST becomes the logged reason.
        If ifeas = True Then
          Dim sTmp As String = sOutFName
          If DatasetHandle.OutputExists(sTmp) Then
            sErr = ERR_OUTDATASETEXIST
            ifeas = False
          Else
            ifeas = True
          End If
        End If

        ' Runs whether or not the checks above passed, so the environment is set up before the
        ' feasibility branch is taken.
        Dim bInit As Boolean = EnvironmentSetup.InitializeEnvironment()
        bInit = EnvironmentSetup.InitializeEnvironment()

        ' From here on, parameter errors return 1 directly. They skip the ERR_EXECUTINGTOOL and
        ' normal-end log lines that the infeasible branch writes.
        If ifeas = True Then
          Call GeneralConstants.WriteToLogFile(INF_RUNNINGTOOL, sFName, True)

          ' Selection method names are compared exactly, so case matters here. An unknown method
          ' is logged and rejected.
          If sSelectionMethod = s_SELECT_BY_ATTRIBUTES Or sSelectionMethod = s_AREA_SMALLEST_PERC _
                                   Or sSelectionMethod = s_PERIM_SMALLEST_PERC Then
          Else
            Call GeneralConstants.WriteToLogFile(ERR_INVELININMETHOD, sFName, False)
            Return 1
          End If
          ' Elimination method names are compared after upper-casing both sides, so any letter
          ' case of the three accepted names passes.
          If sEliminationMethod.ToUpper = s_LARGEST_AREA.ToUpper Or _
          sEliminationMethod.ToUpper = s_LARGEST_PERIM.ToUpper Or _
           sEliminationMethod.ToUpper = s_LARGEST_COMMON_BOR.ToUpper Then
          Else
            Call GeneralConstants.WriteToLogFile(ERR_ELIMINMETHOD, sFName, False)
            Return 1
          End If
          ' Attribute selection needs a non-empty expression; the percentage methods need a ratio
          ' in the range that follows.
          If sSelectionMethod = s_SELECT_BY_ATTRIBUTES Then
            If sExpression = "" Then
              Call GeneralConstants.WriteToLogFile(ERR_NOEXPRESSION, sFName, False)
              Return 1
            End If
          ElseIf sSelectionMethod = s_AREA_SMALLEST_PERC Or sSelectionMethod = s_PERIM_SMALLEST_PERC Then
            ' The ratio is a fraction, not a percent. Values 0.25 and 1 pass; 0, a negative
            ' number, or 25 are rejected.
            If dRatio <= 0 Or dRatio > 1 Then
              Call GeneralConstants.WriteToLogFile(ERR_INVALIDPERCENTAGE, sFName, False)
              Return 1
            End If
          End If
          ' Common-border elimination needs a join field; the other elimination methods ignore
          ' sJoinField.
          If sEliminationMethod = s_LARGEST_COMMON_BOR Then
            If sJoinField = "" Then
              Call GeneralConstants.WriteToLogFile(ERR_NOJOINFIELD, sFName, False)
              Return 1
            End If
          End If

          ' Empty sExpression, a zero dRatio or an empty sJoinField are passed through unchanged
          ' when the chosen methods do not use them. The last argument is always an empty string
          ' here.
          Dim pogOutDS As DatasetHandle = GeoprocessingTools.General_EliminateGapOrIsland(ogDSInVect, sOutFName, sSelectionMethod, sEliminationMethod, sExpression, dRatio, sJoinField, "")

          ' A Nothing result is the tool's only failure signal; on success the output layer is
          ' disposed before the dataset that owns it.
          If pogOutDS IsNot Nothing Then
            pogOutDS.ActiveLayer.Dispose()
            pogOutDS.Dataset.Dispose()

            ' Success is recorded as the text of True in the transaction log, and the input and
            ' output names are kept for the record.
            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(True), "", "")
            Call GeneralConstants.WriteToLogFile(INF_OPERAT_SUCCESS, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 0
          Else
            ' On this path every check passed, so sErr is still empty and the logged error is
            ' ERR_EXECUTINGTOOL alone.
            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(False), "", "")
            Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 1
          End If

        Else
          ' Reached when the license gate or the output-exists check failed; sErr then carries the
          ' reason set there.
          Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
          Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
          Return 1
        End If
      Catch ex As Exception
        ' Any exception becomes return code 1, with the message joined to the native last-error
        ' text. The Finally block still releases the input.
        Call GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFName, True)
        Return 1
      Finally
        ' Runs on every Return inside the Try as well as after exceptions, so the input handle is
        ' released exactly once per call.
        ReleaseDataset(ogDSInVect)
      End Try

    End Function
    ''' <summary>
    ''' Builds polygon adjacency output from the input layer through General_PolygonAdjacency. It
    ''' uses the same open, vector, license and output-exists gate as EliminateX, and has no
    ''' tool-specific parameter checks.
    ''' </summary>
    Public Function PolygonAdjacency(ByVal sInDatasetName As String, _
                                     ByVal sOutFName As String, _
                                     Optional ByVal sLinkField As String = "") As Integer
      Dim sFName As String = "PolygonAdjacency"
      Dim ogDSInVect As DatasetHandle = Nothing

      Try
        Dim sErr As String = String.Empty
        ' A missing input returns 1 here, before any license refresh or environment setup takes
        ' place.
        ogDSInVect = DatasetHandle.OpenDataset(sInDatasetName, "")
        If ogDSInVect Is Nothing Then
          Call GeneralConstants.WriteToLogFile(ERR_DATASETNOTFOUND & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If
        If DatasetKind.OGRGetDatasetType(ogDSInVect) <> VECTOR_DATASET_TYPE Then
          Call GeneralConstants.WriteToLogFile(ERR_VECTORDATASET & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If

        Call LicenseChecker.RefreshLicense()
        Dim ifeas As Boolean
        ' Same license gate: the buffer-count sum must be 10, and then either a full license or
        ' the extension with at most 100 features.
        If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10 Then
          'PuntosGratis - Puntos Pagados + Puntos CEE + Puntos de Red >= 0 (10)
          If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
            If LicenseState.HasExtension Then
              ' Poner aquí el control de nº de parcelas, ang de giro
              Dim lFeatureNo As Long = ogDSInVect.ActiveLayer.GetFeatureCount(1)
              If (lFeatureNo > 100) Then
                sErr = "Catograma layer should have less than 100 features"
                ifeas = False
              Else
                ifeas = True
              End If
            Else
              sErr = "License extension not available"
              ifeas = False
            End If
          Else
            ifeas = True
          End If
        Else
          ifeas = LicenseChecker.ReportLicenseProblem(K_BASIC_FEA_OGIS)
          sErr = "No OGIS Basic Features"
          ifeas = False
        End If

        If ifeas = True Then
          Dim sTmp As String = sOutFName
          If DatasetHandle.OutputExists(sTmp) Then
            sErr = ERR_OUTDATASETEXIST
            ifeas = False
          Else
            ifeas = True
          End If
        End If

        ' Environment initialisation happens before the feasibility branch, so it also runs when
        ' the run will be refused.
        Dim bInit As Boolean = EnvironmentSetup.InitializeEnvironment()
        bInit = EnvironmentSetup.InitializeEnvironment()

        If ifeas = True Then
          Call GeneralConstants.WriteToLogFile(INF_RUNNINGTOOL, sFName, True)

          ' sLinkField is optional and passed as given, empty by default. The trailing empty
          ' string is a fixed argument for this call.
          Dim pogOutDS As DatasetHandle = GeoprocessingTools.General_PolygonAdjacency(ogDSInVect, sOutFName, sLinkField, "")

          If pogOutDS IsNot Nothing Then
            pogOutDS.ActiveLayer.Dispose()
            pogOutDS.Dataset.Dispose()

            ' Transaction entry is written only after the tool returns a dataset; infeasible runs
            ' get no transaction entry.
            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(True), "", "")
            Call GeneralConstants.WriteToLogFile(INF_OPERAT_SUCCESS, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 0

          Else
            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(False), "", "")
            Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 1
          End If

        Else
          ' Logs the reason kept in sErr, such as the feature-count limit, a missing extension, or
          ' an existing output.
          Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
          Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
          Return 1
        End If
      Catch ex As Exception
        Call GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFName, True)
        Return 1
      Finally
        ReleaseDataset(ogDSInVect)
      End Try
    End Function
    ''' <summary>
    ''' Converts polygons to polylines through General_PolygonToPolyline. It passes dFuzzy
    ''' unchanged; this function applies no range check to it. Labels and link field are optional
    ''' and default to empty.
    ''' </summary>
    Public Function PolygonsToPolylinesAdvanced(ByVal sInDatasetName As String, _
                                                ByVal sOutFName As String, _
                                                ByVal dFuzzy As Double, _
                                                Optional ByVal sLabelsFName As String = "", _
                                                Optional ByVal sLinkField As String = "") As Integer

      Dim sFName As String = "PolygonsToPolylinesAdvanced"
      Dim ogDSInVect As DatasetHandle = Nothing

      Try
        Dim sErr As String = String.Empty
        ' The input must open and be a vector dataset; both checks log the native error text
        ' before returning 1.
        ogDSInVect = DatasetHandle.OpenDataset(sInDatasetName, "")
        If ogDSInVect Is Nothing Then
          Call GeneralConstants.WriteToLogFile(ERR_DATASETNOTFOUND & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If
        If DatasetKind.OGRGetDatasetType(ogDSInVect) <> VECTOR_DATASET_TYPE Then
          Call GeneralConstants.WriteToLogFile(ERR_VECTORDATASET & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If

        Call LicenseChecker.RefreshLicense()
        Dim ifeas As Boolean
        ' License gate identical to the other tools; its outcome is held in ifeas and sErr until
        ' after environment setup.
        If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10 Then
          'PuntosGratis - Puntos Pagados + Puntos CEE + Puntos de Red >= 0 (10)
          If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
            If LicenseState.HasExtension Then
              ' Poner aquí el control de nº de parcelas, ang de giro
              Dim lFeatureNo As Long = ogDSInVect.ActiveLayer.GetFeatureCount(1)
              If (lFeatureNo > 100) Then
                sErr = "Catograma layer should have less than 100 features"
                ifeas = False
              Else
                ifeas = True
              End If
            Else
              sErr = "License extension not available"
              ifeas = False
            End If
          Else
            ifeas = True
          End If
        Else
          ifeas = LicenseChecker.ReportLicenseProblem(K_BASIC_FEA_OGIS)
          sErr = "No OGIS Basic Features"
          ifeas = False
        End If

        If ifeas = True Then
          Dim sTmp As String = sOutFName
          ' sOutFName is copied to sTmp before the existence test, so OutputExists works on the
          ' copy and the argument is not passed to it directly.
          If DatasetHandle.OutputExists(sTmp) Then
            sErr = ERR_OUTDATASETEXIST
            ifeas = False
          Else
            ifeas = True
          End If
        End If

        Dim bInit As Boolean = EnvironmentSetup.InitializeEnvironment()
        bInit = EnvironmentSetup.InitializeEnvironment()

        If ifeas = True Then
          Call GeneralConstants.WriteToLogFile(INF_RUNNINGTOOL, sFName, True)

          ' The labels file name and link field reach the tool as given; an empty string is what
          ' the optional defaults supply.
          Dim pogOutDS As DatasetHandle = GeoprocessingTools.General_PolygonToPolyline(ogDSInVect, sOutFName, dFuzzy, sLabelsFName, sLinkField, "")

          ' Both handles of the returned dataset are disposed here, because the caller only
          ' receives a status code and never the dataset.
          If pogOutDS IsNot Nothing Then
            pogOutDS.ActiveLayer.Dispose()
            pogOutDS.Dataset.Dispose()

            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(True), "", "")
            Call GeneralConstants.WriteToLogFile(INF_OPERAT_SUCCESS, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 0

          Else
            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(False), "", "")
            Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 1
          End If

        Else
          ' Refusal path: no tool ran, so there is no output to dispose and no transaction entry
          ' is written.
          Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
          Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
          Return 1
        End If
      Catch ex As Exception
        Call GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFName, True)
        Return 1
      Finally
        ReleaseDataset(ogDSInVect)
      End Try

    End Function
    ''' <summary>
    ''' Computes per-polygon characteristics into a new output through PolygonTools. Depth and
    ''' fractal calculations are off by default, and the precision defaults to 5. Only the open
    ''' check runs before the license gate.
    ''' </summary>
    Public Function PolygonCharacteristics(ByVal sInDatasetName As String, _
                                           ByVal sOutFName As String, _
                                           Optional bCalculateDepth As Boolean = False, _
                                           Optional bCalculateFract As Boolean = False, _
                                           Optional iPrecision As Integer = 5) As Integer
      Dim sFName As String = "PolygonCharacteristics"
      Dim ogDSInVect As DatasetHandle = Nothing

      Try
        Dim sErr As String = String.Empty
        ' Nothing returned from OpenDataset is the only input check here before licensing starts.
        ogDSInVect = DatasetHandle.OpenDataset(sInDatasetName, "")
        If ogDSInVect Is Nothing Then
          Call GeneralConstants.WriteToLogFile(ERR_DATASETNOTFOUND & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If

        Dim ifeas As Boolean
        Call LicenseChecker.RefreshLicense()
        ' A total other than 10 from the buffer counts makes the run infeasible with the
        ' basic-features reason.
        If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10 Then
          'PuntosGratis - Puntos Pagados + Puntos CEE + Puntos de Red >= 0 (10)
          If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
            If LicenseState.HasExtension Then
              ' Poner aquí el control de nº de parcelas, ang de giro
              Dim lFeatureNo As Long = ogDSInVect.ActiveLayer.GetFeatureCount(1)
              ' The feature limit applies only to non-full licenses holding the extension; exactly
              ' 100 features is still allowed.
              If (lFeatureNo > 100) Then
                sErr = "Catograma layer should have less than 100 features"
                ifeas = False
              Else
                ifeas = True
              End If
            Else
              sErr = "License extension not available"
              ifeas = False
            End If
          Else
            ifeas = True
          End If
        Else
          ifeas = LicenseChecker.ReportLicenseProblem(K_BASIC_FEA_OGIS)
          sErr = "No OGIS Basic Features"
          ifeas = False
        End If

        If ifeas = True Then
          Dim sTmp As String = sOutFName
          If DatasetHandle.OutputExists(sTmp) Then
            sErr = ERR_OUTDATASETEXIST
            ifeas = False
          Else
            ifeas = True
          End If
        End If

        Dim bInit As Boolean = EnvironmentSetup.InitializeEnvironment()
        bInit = EnvironmentSetup.InitializeEnvironment()

        If ifeas = True Then
          Call GeneralConstants.WriteToLogFile(INF_RUNNINGTOOL, sFName, True)

          ' The two flags and iPrecision are forwarded as given; this function does not check the
          ' precision range.
          Dim pogOutDS As DatasetHandle = PolygonTools.General_PolygonCharacteristics(ogDSInVect, sOutFName, bCalculateDepth, bCalculateFract, iPrecision)
          If pogOutDS IsNot Nothing Then
            pogOutDS.ActiveLayer.Dispose()
            pogOutDS.Dataset.Dispose()

            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(True), "", "")
            Call GeneralConstants.WriteToLogFile(INF_OPERAT_SUCCESS, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            ' Zero is the only success code; every other exit returns 1.
            Return 0

          Else
            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(False), "", "")
            Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 1
          End If

        Else
          Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
          Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
          Return 1
        End If
      Catch ex As Exception
        ' Exceptions from the tool or the license calls end here and return 1 after logging.
        Call GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFName, True)
        Return 1
      Finally
        ReleaseDataset(ogDSInVect)
      End Try
    End Function
    ''' <summary>
    ''' Cleans gaps through General_CleanGaps, optionally also cleaning the polygons themselves. An
    ''' omitted dFuzzy arrives as 0, because Nothing for a Double is zero, and is passed on
    ''' unchanged.
    ''' </summary>
    Public Function CleanGaps(ByVal sInDatasetName As String, _
                               ByVal sOutFName As String, _
                               Optional bCleanPolygons As Boolean = False, _
                               Optional dFuzzy As Double = Nothing) As Integer
      Dim sFName As String = "CleanGaps"
      Dim ogDSInVect As DatasetHandle = Nothing

      Try
        Dim sErr As String = String.Empty
        ' The input is opened before the license gate, so the feature count below can be read from
        ' its active layer.
        ogDSInVect = DatasetHandle.OpenDataset(sInDatasetName, "")
        If ogDSInVect Is Nothing Then
          Call GeneralConstants.WriteToLogFile(ERR_DATASETNOTFOUND & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If
        Dim ifeas As Boolean
        Call LicenseChecker.RefreshLicense()
        ' Same license arithmetic as the other tools; a result other than 10 makes ifeas False.
        If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10 Then
          'PuntosGratis - Puntos Pagados + Puntos CEE + Puntos de Red >= 0 (10)
          If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
            If LicenseState.HasExtension Then
              ' Poner aquí el control de nº de parcelas, ang de giro
              Dim lFeatureNo As Long = ogDSInVect.ActiveLayer.GetFeatureCount(1)
              If (lFeatureNo > 100) Then
                sErr = "Catograma layer should have less than 100 features"
                ifeas = False
              Else
                ifeas = True
              End If
            Else
              sErr = "License extension not available"
              ifeas = False
            End If
          Else
            ifeas = True
          End If
        Else
          ifeas = LicenseChecker.ReportLicenseProblem(K_BASIC_FEA_OGIS)
          sErr = "No OGIS Basic Features"
          ifeas = False
        End If
        If ifeas = True Then
          Dim sTmp As String = sOutFName
          ' An existing output replaces any earlier sErr with ERR_OUTDATASETEXIST. This can only
          ' follow a feasible license result, because the test runs only when ifeas is True.
          If DatasetHandle.OutputExists(sTmp) Then
            sErr = ERR_OUTDATASETEXIST
            ifeas = False
          Else
            ifeas = True
          End If
        End If

        Dim bInit As Boolean = EnvironmentSetup.InitializeEnvironment()
        bInit = EnvironmentSetup.InitializeEnvironment()

        If ifeas = True Then

          Call GeneralConstants.WriteToLogFile(INF_RUNNINGTOOL, sFName, True)
          ' OUTPUTTEXT_P is passed as the last argument, where most other tools in this class pass
          ' an empty string.
          Dim pogOutDS As DatasetHandle = GeoprocessingTools.General_CleanGaps(ogDSInVect, sOutFName, dFuzzy, bCleanPolygons, OUTPUTTEXT_P)
          If pogOutDS IsNot Nothing Then
            pogOutDS.ActiveLayer.Dispose()
            pogOutDS.Dataset.Dispose()

            ' Both log writes and the transaction entry happen only after the returned dataset's
            ' handles are disposed.
            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(True), "", "")
            Call GeneralConstants.WriteToLogFile(INF_OPERAT_SUCCESS, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 0

          Else
            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(False), "", "")
            Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 1
          End If

        Else
          Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
          Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
          Return 1
        End If
      Catch ex As Exception
        Call GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFName, True)
        Return 1
      Finally
        ReleaseDataset(ogDSInVect)
      End Try

    End Function
    ''' <summary>
    ''' Fills holes in polygons up to an area tolerance through General_FillPolygonHoles. A missing,
    ''' zero or negative tolerance is widened so that every hole qualifies.
    ''' </summary>
    Public Function FillPolygonHoles(ByVal sInDatasetName As String, _
                               ByVal sOutFName As String, _
                               Optional dAreaTol As Double = Nothing) As Integer
      Dim sFName As String = "FillPolygonHoles"
      Dim ogDSInVect As DatasetHandle = Nothing

      Try
        Dim sErr As String = String.Empty
        ogDSInVect = DatasetHandle.OpenDataset(sInDatasetName, "")
        If ogDSInVect Is Nothing Then
          Call GeneralConstants.WriteToLogFile(ERR_DATASETNOTFOUND & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If
        ' For example, an omitted tolerance is 0 and becomes 999999999999999.0, while 12.5 stays
        ' 12.5. This happens before licensing, so the tool always receives a positive tolerance.
        If dAreaTol <= 0 Then dAreaTol = 999999999999999.0

        Dim ifeas As Boolean
        Call LicenseChecker.RefreshLicense()
        ' License gate as in the other tools: the full license bypasses the feature count, and the
        ' extension path limits it to 100.
        If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10 Then
          'PuntosGratis - Puntos Pagados + Puntos CEE + Puntos de Red >= 0 (10)
          If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
            If LicenseState.HasExtension Then
              ' Poner aquí el control de nº de parcelas, ang de giro
              Dim lFeatureNo As Long = ogDSInVect.ActiveLayer.GetFeatureCount(1)
              If (lFeatureNo > 100) Then
                sErr = "Catograma layer should have less than 100 features"
                ifeas = False
              Else
                ifeas = True
              End If
            Else
              sErr = "License extension not available"
              ifeas = False
            End If
          Else
            ifeas = True
          End If
        Else
          ifeas = LicenseChecker.ReportLicenseProblem(K_BASIC_FEA_OGIS)
          sErr = "No OGIS Basic Features"
          ifeas = False
        End If
        If ifeas = True Then
          Dim sTmp As String = sOutFName
          ' Checking the output before running means an earlier result is never overwritten; the
          ' run is refused instead.
          If DatasetHandle.OutputExists(sTmp) Then
            sErr = ERR_OUTDATASETEXIST
            ifeas = False
          Else
            ifeas = True
          End If
        End If

        Dim bInit As Boolean = EnvironmentSetup.InitializeEnvironment()
        bInit = EnvironmentSetup.InitializeEnvironment()

        If ifeas = True Then
          Call GeneralConstants.WriteToLogFile(INF_RUNNINGTOOL, sFName, True)
          ' The adjusted dAreaTol, and not the caller's original value, is what the tool receives.
          Dim pogOutDS As DatasetHandle = PolygonTools.General_FillPolygonHoles(ogDSInVect, sOutFName, dAreaTol, "")
          If pogOutDS IsNot Nothing Then
            pogOutDS.ActiveLayer.Dispose()
            pogOutDS.Dataset.Dispose()

            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(True), "", "")
            Call GeneralConstants.WriteToLogFile(INF_OPERAT_SUCCESS, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            ' Success logs the operation, writes the normal-end line, and returns 0; the input is
            ' then released by Finally.
            Return 0

          Else
            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(False), "", "")
            Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 1
          End If

        Else
          Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
          Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
          Return 1
        End If
      Catch ex As Exception
        ' The message text and the native last-error text are concatenated into one log line for
        ' the exception.
        Call GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFName, True)
        Return 1
      Finally
        ReleaseDataset(ogDSInVect)
      End Try

    End Function
    ''' <summary>
    ''' Dissolves polygons that share the values of sDissolveFields through
    ''' General_DissolvePolygons, with optional statistics fields and multipart output. The
    ''' vector-kind check and license gate are the same as in EliminateX.
    ''' </summary>
    Public Function DissolvePolygons(ByVal sInDatasetName As String, _
                                     ByVal sOutFName As String, _
                                     ByVal sDissolveFields As String, _
                                     Optional ByVal sStatisticsFields As String = "", _
                                     Optional bCreateMultipart As Boolean = False) As Integer
      Dim sFName As String = "DissolvePolygons"
      Dim ogDSInVect As DatasetHandle = Nothing

      Try
        Dim sErr As String = String.Empty
        ogDSInVect = DatasetHandle.OpenDataset(sInDatasetName, "")
        If ogDSInVect Is Nothing Then
          Call GeneralConstants.WriteToLogFile(ERR_DATASETNOTFOUND & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If
        ' Non-vector input is rejected before any license work or environment setup takes place.
        If DatasetKind.OGRGetDatasetType(ogDSInVect) <> VECTOR_DATASET_TYPE Then
          Call GeneralConstants.WriteToLogFile(ERR_VECTORDATASET & NativeMethods.GetLastErrorMessage(), sFName, False)
          Return 1
        End If

        Dim ifeas As Boolean
        Call LicenseChecker.RefreshLicense()
        ' The buffer-count sum must equal 10; otherwise the run is refused with the basic-features
        ' reason.
        If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10 Then
          'PuntosGratis - Puntos Pagados + Puntos CEE + Puntos de Red >= 0 (10)
          If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
            If LicenseState.HasExtension Then
              ' Poner aquí el control de nº de parcelas, ang de giro
              Dim lFeatureNo As Long = ogDSInVect.ActiveLayer.GetFeatureCount(1)
              If (lFeatureNo > 100) Then
                sErr = "Catograma layer should have less than 100 features"
                ifeas = False
              Else
                ifeas = True
              End If
            Else
              sErr = "License extension not available"
              ifeas = False
            End If
          Else
            ifeas = True
          End If
        Else
          ifeas = LicenseChecker.ReportLicenseProblem(K_BASIC_FEA_OGIS)
          sErr = "No OGIS Basic Features"
          ifeas = False
        End If

        If ifeas = True Then
          Dim sTmp As String = sOutFName
          ' An existing output stops the run here, and the reason is logged by the refusal branch
          ' below.
          If DatasetHandle.OutputExists(sTmp) Then
            sErr = ERR_OUTDATASETEXIST
            ifeas = False
          Else
            ifeas = True
          End If
        End If

        ' Environment initialisation is called repeatedly here and runs whether or not the run is
        ' feasible; bInit is not read afterwards.
        Dim bInit As Boolean = EnvironmentSetup.InitializeEnvironment()
        bInit = EnvironmentSetup.InitializeEnvironment()
        bInit = EnvironmentSetup.InitializeEnvironment()

        If ifeas = True Then

          Call GeneralConstants.WriteToLogFile(INF_RUNNINGTOOL, sFName, True)
          ' The dissolve and statistics field lists are passed on as single strings; their format
          ' is handled by the tool, not here.
          Dim pogOutDS As DatasetHandle = PolygonTools.General_DissolvePolygons(ogDSInVect, sOutFName, sDissolveFields, sStatisticsFields, bCreateMultipart)
          If pogOutDS IsNot Nothing Then
            pogOutDS.ActiveLayer.Dispose()
            pogOutDS.Dataset.Dispose()

            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(True), "", "")
            Call GeneralConstants.WriteToLogFile(INF_OPERAT_SUCCESS, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 0

          Else
            ' Failure is recorded as the text of False, next to the input and output names, in the
            ' transaction log.
            Call GeneralConstants.WriteTransactionLogEntry(sFName, sInDatasetName, sOutFName, CStr(False), "", "")
            Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
            Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
            Return 1
          End If

        Else
          ' Infeasible runs log the stored reason and the normal-end line, then return 1 without
          ' calling the tool.
          Call GeneralConstants.WriteToLogFile(ERR_EXECUTINGTOOL & sErr, sFName, True)
          Call GeneralConstants.WriteToLogFile(INF_SCS_NORMALEND, "", False)
          Return 1
        End If
      Catch ex As Exception
        Call GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFName, True)
        Return 1
      Finally
        ' Releases the input on every path, including the early returns for a missing or
        ' non-vector dataset.
        ReleaseDataset(ogDSInVect)
      End Try

    End Function
#End Region

  End Class
End Namespace
