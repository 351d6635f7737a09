' Exposes geoprocessing entry points that convert or filter vector datasets, plus helpers for
' settings, logging, the temp folder and the license. Each Integer function returns 0 on success
' and 1 on failure, and catches exceptions so that it returns a code instead of throwing. The
' conversion methods share one sequence: open the input with DatasetHandle.OpenDataset, check its
' geometry type and arguments, refresh and evaluate the license, reject an output name that
' already exists, initialise the environment, call a GeometryConverter or GeoprocessingTools
' routine, dispose the returned layer and dataset, and write a transaction log entry. The input
' handle lives in pFC, declared outside the Try, so the Finally block can pass it to
' ReleaseDataset whichever way the method exits.
Imports System.IO
Imports System.Windows.Forms
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

    ''' <summary>
    ''' Opens sInDatasetName and writes a copy to sOutFName through
    ''' GeometryConverter.ConvertToShapeZ, passing the Z field name and the bM flag unchanged. It
    ''' returns 0 only when the converter returns a dataset, and 1 for a missing input, a refused
    ''' license, an existing output name, a null result or an exception.
    ''' </summary>
    Public Function ShapeToShapeZ(ByVal sInDatasetName As String,
                                  ByVal sOutFName As String,
                                  ByVal sZFieldName As String,
                                  Optional ByVal bM As Boolean = False) As Integer

        ' Used as the source name in every log and transaction entry this method writes.
        Dim sFunctionName As String = "ShapeToShapeZ"
        Dim sProcLogPath As String = "\ShapeToShapeZ.etp"
        Dim sResultFileName As String = "\ProcessInfo.xml"
        ' Declared before the Try so that the Finally block can release whatever handle
        ' OpenDataset returned, including on early returns.
        Dim pFC As DatasetHandle = Nothing

        Try

            Dim sLicMsg As String = String.Empty

            'Dataset check
            pFC = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' A missing input ends the run before any license work. This entry passes False as the
            ' third argument, unlike the progress and result entries below, which pass True.
            If pFC Is Nothing Then
                GeneralConstants.WriteToLogFile("Cannot find dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If

            'Tool logic
            LicenseChecker.RefreshLicense()

            ' Starts out False, then carries the combined license and output-name decision into
            ' the branch that runs the conversion.
            Dim bLicenseOk As Boolean

            ' When the weighted sum of the three CountBuffer results differs from 10, the license
            ' problem is reported and the run is refused. Only when the sum equals exactly 10 is
            ' the license level examined at all.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bIsLicensed As Boolean = LicenseChecker.ReportLicenseProblem("VelriVan ETL Tools")
                sLicMsg = "OK Advanced"
                bLicenseOk = False

            Else
                ' Without a full license, the run can still go ahead when
                ' LicenseState.HasExtension is set. With neither, it is refused.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sLicMsg = "Fixed license not found."
                    If LicenseState.HasExtension Then
                        bLicenseOk = True
                    Else
                        bLicenseOk = False
                    End If
                Else
                    bLicenseOk = True
                End If
            End If

            'Output check
            If bLicenseOk Then
                'Check output name
                If DatasetHandle.OutputExists(sOutFName) Then
                    ' This check runs only after the license passed, so an existing output name
                    ' replaces the license message that would be logged.
                    sLicMsg = "Invalid output dataset name."
                    bLicenseOk = False
                Else
                    bLicenseOk = True
                End If
            End If

            'Check memory handling
            Dim bSetup As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSetup = EnvironmentSetup.InitializeEnvironment()

            ' At this point the flag is True only if the license test and the output-name test
            ' both passed.
            If bLicenseOk Then
                GeneralConstants.WriteToLogFile("Creating output dataset...", sFunctionName, True)

                'Exec function
                Dim pOutDS As DatasetHandle = GeometryConverter.ConvertToShapeZ(pFC, sOutFName, sZFieldName, bM)

                ' A null result from the converter counts as failure. It is logged as a False
                ' transaction and returns 1.
                If Not pOutDS Is Nothing Then
                    'Dispose GDAL objects
                    pOutDS.ActiveLayer.Dispose()
                    ' The layer is disposed before the dataset that holds it. Every conversion
                    ' method in this class follows that same order.
                    pOutDS.Dataset.Dispose()

                    'Save in proc log
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    ' A success run closes with "Done." and then an empty entry with no function
                    ' name. The failure branches below end with the same empty entry.
                    GeneralConstants.WriteToLogFile("Done.", sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch oEx As Exception
            ' The exception text and the native error text are joined with no separator between
            ' them, and the method returns 1 instead of rethrowing.
            GeneralConstants.WriteToLogFile(oEx.Message & NativeMethods.GetLastErrorMessage(), sFunctionName, True)
            Return 1
        Finally
            ' Runs after every Return inside the Try as well as after the Catch, so the input
            ' handle is handed to ReleaseDataset on each exit.
            ReleaseDataset(pFC)
        End Try

    End Function


    ''' <summary>
    ''' Converts a point dataset to one carrying Z and M values taken from the named fields. Both
    ''' field names default to an empty string, and the defaults are forwarded to
    ''' GeometryConverter.ConvertPointsToZM unchanged.
    ''' </summary>
    Public Function PointsToPointsZM(ByVal sInDatasetName As String,
                                     ByVal sOutFName As String,
                                     Optional ByVal sZFieldName As String = "",
                                     Optional ByVal sMFieldName As String = "") As Integer

        ' Identifies this method in the log and in the transaction entry.
        Dim sFunctionName As String = "PointsToPointsZM"
        Dim sProcLogPath As String = "\PointsToPointsZM.etp"
        Dim sResultFileName As String = "\ProcessInfo.xml"

        Dim bLicenseOk As Boolean

        Dim sLicMsg As String = String.Empty
        Dim pFC As DatasetHandle = Nothing

        Try

            'Dataset check
            pFC = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' The dataset must open before its geometry type can be read, so this check comes
            ' first.
            If pFC Is Nothing Then
                GeneralConstants.WriteToLogFile("Cannot find dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If

            'Geometry type check
            If DatasetKind.GetGeometryType(pFC) <> "Point" Then
                ' Reached when the geometry type string is anything other than exactly "Point".
                ' Unlike the polygon and line checks in this class, "Multi" is not stripped first,
                ' so a "MultiPoint" type is rejected.
                GeneralConstants.WriteToLogFile("Input dataset must be a point dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If


            'Tool logic
            LicenseChecker.RefreshLicense()

            ' Same license gate as the other conversion methods: a weighted CountBuffer sum other
            ' than 10 refuses the run.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bIsLicensed As Boolean = LicenseChecker.ReportLicenseProblem("VelriVan ETL Tools")
                sLicMsg = "OK Advanced"
                bLicenseOk = False

            Else
                ' A partial license with the extension present still lets the run proceed.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sLicMsg = "Fixed license not found."
                    If LicenseState.HasExtension Then
                        bLicenseOk = True
                    Else
                        bLicenseOk = False
                    End If
                Else
                    bLicenseOk = True
                End If
            End If

            'Output check
            If bLicenseOk Then
                'Check output name
                If DatasetHandle.OutputExists(sOutFName) Then
                    sLicMsg = "Invalid output dataset name."
                    bLicenseOk = False
                Else
                    bLicenseOk = True
                End If
            End If

            'Check memory handling
            Dim bSetup As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSetup = EnvironmentSetup.InitializeEnvironment()

            ' The flag now requires both a passing license and an output name that does not
            ' already exist.
            If bLicenseOk Then
                GeneralConstants.WriteToLogFile("Creating output dataset...", sFunctionName, True)

                'Exec function
                Dim pOutFC As DatasetHandle = GeometryConverter.ConvertPointsToZM(pFC, sOutFName, "", sZFieldName, sMFieldName)
                ' The converter is called with an empty third argument and the Z and M field names
                ' exactly as received. A null return is treated as failure.
                If Not pOutFC Is Nothing Then
                    'Dispose GDAL objects
                    pOutFC.ActiveLayer.Dispose()
                    pOutFC.Dataset.Dispose()

                    'Save in proc log
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile("Done.", sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch oEx As Exception
            ' Any exception is logged together with the native error text and turned into return
            ' code 1.
            GeneralConstants.WriteToLogFile(oEx.Message & NativeMethods.GetLastErrorMessage(), sFunctionName, True)
            Return 1
        Finally
            ' The input handle opened at the start is released here on every exit path.
            ReleaseDataset(pFC)
        End Try

    End Function


    ''' <summary>
    ''' Turns a polygon or multipolygon dataset into polylines through
    ''' GeometryConverter.ConvertPolygonsToPolylines. The bKeepZ and bKeepM flags, both False by
    ''' default, are passed through unchanged.
    ''' </summary>
    Public Function PolygonsToPolylines(ByVal sInDatasetName As String,
                                        ByVal sOutFName As String,
                                        Optional ByVal bKeepZ As Boolean = False,
                                        Optional ByVal bKeepM As Boolean = False) As Integer

        ' Name used for this method's log and transaction entries.
        Dim sFunctionName As String = "PolygonsToPolylines"
        Dim sProcLogPath As String = "\PolygonsToPolylines.etp"
        Dim sResultFileName As String = "\ProcessInfo.xml"

        Dim bLicenseOk As Boolean

        Dim sLicMsg As String = String.Empty
        Dim pFC As DatasetHandle = Nothing

        Try

            'Dataset check
            pFC = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pFC Is Nothing Then
                GeneralConstants.WriteToLogFile("Cannot find dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If

            'Geometry type check
            If DatasetKind.GetGeometryType(pFC).Replace("Multi", "") <> "Polygon" Then
                ' Reached when the type is not a polygon. Every "Multi" is removed before the
                ' comparison, so "MultiPolygon" becomes "Polygon" and is accepted, while
                ' "LineString" or "Point" lands here.
                GeneralConstants.WriteToLogFile("Input dataset must be a polygon dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If


            'Tool logic
            LicenseChecker.RefreshLicense()

            ' License gate shared with the other conversions. Any weighted sum other than 10 leads
            ' to a refusal.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bIsLicensed As Boolean = LicenseChecker.ReportLicenseProblem("VelriVan ETL Tools")
                sLicMsg = "OK Advanced"
                bLicenseOk = False

            Else
                ' A missing full license is tolerated only when the extension flag is set.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sLicMsg = "Fixed license not found."
                    If LicenseState.HasExtension Then
                        bLicenseOk = True
                    Else
                        bLicenseOk = False
                    End If
                Else
                    bLicenseOk = True
                End If
            End If

            'Output check
            If bLicenseOk Then
                'Check output name
                If DatasetHandle.OutputExists(sOutFName) Then
                    sLicMsg = "Invalid output dataset name."
                    bLicenseOk = False
                Else
                    bLicenseOk = True
                End If
            End If

            'Check memory handling
            Dim bSetup As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSetup = EnvironmentSetup.InitializeEnvironment()

            ' The conversion runs only when the license and the output name both passed.
            If bLicenseOk Then
                GeneralConstants.WriteToLogFile("Creating output dataset...", sFunctionName, True)

                'Exec function
                Dim pOutFC As DatasetHandle = GeometryConverter.ConvertPolygonsToPolylines(pFC, sOutFName, bKeepZ, bKeepM)

                ' The converter signals failure by returning Nothing. That outcome is recorded as
                ' a False transaction.
                If Not pOutFC Is Nothing Then
                    'Dispose GDAL objects
                    pOutFC.ActiveLayer.Dispose()
                    pOutFC.Dataset.Dispose()

                    'Save in proc log
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile("Done.", sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch oEx As Exception
            ' Exceptions become return code 1 after their message and the native error text are
            ' logged.
            GeneralConstants.WriteToLogFile(oEx.Message & NativeMethods.GetLastErrorMessage(), sFunctionName, True)
            Return 1
        Finally
            ' Releases the input dataset regardless of the outcome.
            ReleaseDataset(pFC)
        End Try

    End Function


    ''' <summary>
    ''' Derives points from a polygon or multipolygon dataset using one of four named options. It
    ''' optionally removes duplicates and keeps position, Z and M, according to the flags. Its
    ''' output-name and option checks run before the license check, so bad arguments are rejected
    ''' without touching the license.
    ''' </summary>
    Public Function PolygonsToPoints(ByVal sInDatasetName As String,
                                     ByVal sOutFName As String,
                                     ByVal sOption As String,
                                     Optional ByVal bRemoveDuplicates As Boolean = False,
                                     Optional ByVal bPosition As Boolean = False,
                                     Optional ByVal bKeepZ As Boolean = False,
                                     Optional ByVal bKeepM As Boolean = False) As Integer

        ' Name written to the log and to the transaction entry for this method.
        Dim sFunctionName As String = "PolygonsToPoints"
        Dim sProcLogPath As String = "\PolygonsToPoints.etp"
        Dim sResultFileName As String = "\ProcessInfo.xml"

        Dim bLogOk As Boolean = False

        Dim bLogDone As Boolean = False
        Dim pFC As DatasetHandle = Nothing

        Try

            Dim sLicMsg As String = String.Empty

            'Dataset check
            pFC = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' Without an opened input, neither the geometry type nor the later steps can proceed.
            If pFC Is Nothing Then
                GeneralConstants.WriteToLogFile("Cannot find dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If

            'Geometry type check
            If DatasetKind.GetGeometryType(pFC).Replace("Multi", "") <> "Polygon" Then
                ' Polygon and multipolygon inputs both pass, because "Multi" is removed before the
                ' comparison.
                GeneralConstants.WriteToLogFile("Input dataset must be a polygon dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If

            ' An existing output name is rejected here before the license is evaluated, and again
            ' after it, inside the license branch.
            If DatasetHandle.OutputExists(sOutFName) Then
                GeneralConstants.WriteToLogFile("Invalid output dataset name." & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If

            ' The match ignores case because both sides are upper-cased. For example, "all
            ' vertices" and "ALL VERTICES" both match. The Then branch is empty, so only a
            ' non-match acts. Because Or evaluates all four comparisons, a Nothing option throws
            ' at the first ToUpper and ends in the Catch with return code 1.
            If sOption.ToUpper = "Centroids".ToUpper Or
                sOption.ToUpper = "Exterior Vertices".ToUpper Or
                sOption.ToUpper = "Interior Vertices".ToUpper Or
                sOption.ToUpper = "All Vertices".ToUpper Then
            Else
                ' Lists the accepted option names in the log and refuses the run before any
                ' license work.
                GeneralConstants.WriteToLogFile("Invalid polygon-to-point conversion option.  Options are: " & vbCrLf &
                    "Centroids" & vbCrLf &
                    "Exterior Vertices" & vbCrLf &
                    "Interior Vertices" & vbCrLf &
                    "All Vertices" & vbCrLf, sFunctionName, True)
                Return 1
            End If

            'Tool logic
            LicenseChecker.RefreshLicense()

            Dim bLicenseOk As Boolean

            ' Same weighted CountBuffer test as the other conversions: only a sum of exactly 10
            ' moves on to the license-level check.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bIsLicensed As Boolean = LicenseChecker.ReportLicenseProblem("VelriVan ETL Tools")
                sLicMsg = "OK Advanced"
                bLicenseOk = False

            Else
                ' When the license is not full, the extension flag alone decides whether the run
                ' may continue.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sLicMsg = "Fixed license not found."
                    If LicenseState.HasExtension Then
                        bLicenseOk = True
                    Else
                        bLicenseOk = False
                    End If
                Else
                    bLicenseOk = True
                End If
            End If

            'Output check
            If bLicenseOk Then
                'Check output name
                If DatasetHandle.OutputExists(sOutFName) Then
                    sLicMsg = "Invalid output dataset name."
                    bLicenseOk = False
                Else
                    bLicenseOk = True
                End If
            End If

            'Check memory handling
            Dim bSetup As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSetup = EnvironmentSetup.InitializeEnvironment()

            If bLicenseOk Then
                ' Only this conversion forwards the process-log path and the result file name to
                ' its converter. sOption is passed in its original casing, because the ToUpper
                ' comparison above only validated it.
                GeneralConstants.WriteToLogFile("Creating output dataset...", sFunctionName, True)

                'Exec function
                Dim pOutFC As DatasetHandle = GeometryConverter.ConvertPolygonsToPoints(pFC, sOutFName, sOption, bRemoveDuplicates, sProcLogPath, sResultFileName, bPosition, bKeepZ, bKeepM)
                ' Success requires a non-null result from ConvertPolygonsToPoints. Anything else
                ' is logged as a failed transaction.
                If Not pOutFC Is Nothing Then
                    'Dispose GDAL objects
                    pOutFC.ActiveLayer.Dispose()
                    pOutFC.Dataset.Dispose()

                    'Save in proc log
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile("Done.", sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch oEx As Exception
            ' Any exception, including one from a Nothing sOption, is logged and mapped to 1.
            GeneralConstants.WriteToLogFile(oEx.Message & NativeMethods.GetLastErrorMessage(), sFunctionName, True)
            Return 1
        Finally
            ' The input handle is released on every exit, including the early argument-check
            ' returns.
            ReleaseDataset(pFC)
        End Try

    End Function


    ''' <summary>
    ''' Builds polygons from a line or multiline dataset through
    ''' GeometryConverter.ConvertPolylinesToPolygons. By default it uses polyline chains, does not
    ''' force closure and uses a tolerance of 0. All three are passed to the converter unchanged.
    ''' </summary>
    Public Function PolylinesToPolygons(ByVal sInDatasetName As String,
                                        ByVal sOutFName As String,
                                        Optional ByVal bUsePolylineChains As Boolean = True,
                                        Optional ByVal bForceClosure As Boolean = False,
                                        Optional ByVal dTol As Double = 0) As Integer

        ' Name used for this method's log and transaction entries.
        Dim sFunctionName As String = "PolylinesToPolygons"
        Dim sProcLogPath As String = "\PolylinesToPolygons.etp"
        Dim sResultFileName As String = "\ProcessInfo.xml"

        Dim bLicenseOk As Boolean

        Dim sLicMsg As String = String.Empty
        Dim pFC As DatasetHandle = Nothing

        Try

            'Dataset check
            pFC = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' The input has to open before its geometry type can be checked.
            If pFC Is Nothing Then
                GeneralConstants.WriteToLogFile("Cannot find dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If

            'Geometry type check
            If DatasetKind.GetGeometryType(pFC).Replace("Multi", "") <> "LineString" Then
                ' Reached unless the type, with "Multi" removed, is exactly "LineString". That
                ' means "LineString" and "MultiLineString" are accepted, and polygon or point
                ' inputs stop here.
                GeneralConstants.WriteToLogFile("Input dataset must be a polyline dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If


            'Tool logic
            LicenseChecker.RefreshLicense()

            ' License gate identical to the other conversions: a weighted CountBuffer sum other
            ' than 10 refuses the run.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bIsLicensed As Boolean = LicenseChecker.ReportLicenseProblem("VelriVan ETL Tools")
                sLicMsg = "OK Advanced"
                bLicenseOk = False

            Else
                ' Without a full license, the run proceeds only when the extension flag is set.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sLicMsg = "Fixed license not found."
                    If LicenseState.HasExtension Then
                        bLicenseOk = True
                    Else
                        bLicenseOk = False
                    End If
                Else
                    bLicenseOk = True
                End If
            End If

            'Output check
            If bLicenseOk Then
                'Check output name
                If DatasetHandle.OutputExists(sOutFName) Then
                    sLicMsg = "Invalid output dataset name."
                    bLicenseOk = False
                Else
                    bLicenseOk = True
                End If
            End If

            'Check memory handling
            Dim bSetup As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSetup = EnvironmentSetup.InitializeEnvironment()

            ' The conversion is attempted only after both the license and the output name have
            ' passed.
            If bLicenseOk Then
                GeneralConstants.WriteToLogFile("Creating output dataset...", sFunctionName, True)

                'Exec function
                Dim pOutFC As DatasetHandle = GeometryConverter.ConvertPolylinesToPolygons(pFC, sOutFName, bUsePolylineChains, bForceClosure, dTol)

                ' A null converter result is treated as failure and recorded as a False
                ' transaction.
                If Not pOutFC Is Nothing Then
                    'Dispose GDAL objects
                    pOutFC.ActiveLayer.Dispose()
                    pOutFC.Dataset.Dispose()

                    'Save in proc log
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile("Done.", sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch oEx As Exception
            ' An exception is logged together with the native error text, and 1 is returned.
            GeneralConstants.WriteToLogFile(oEx.Message & NativeMethods.GetLastErrorMessage(), sFunctionName, True)
            Return 1
        Finally
            ' Releases the input handle on every exit path.
            ReleaseDataset(pFC)
        End Try

    End Function


    ''' <summary>
    ''' Opens the log form as a modal dialog and discards the dialog result.
    ''' </summary>
    Public Sub ShowLog()

        Dim frm As New LogForm
        ' Because And evaluates both operands, Disposing is read even though frm was just created
        ' on the line above.
        If Not frm Is Nothing And Not frm.Disposing Then
            Dim r As DialogResult = frm.ShowDialog()
        End If

    End Sub


    ''' <summary>
    ''' Shows the settings form modally. Whatever the user chooses is not read back here.
    ''' </summary>
    Public Sub ShowSettings()

        Dim frm As ShapeOptionsForm = New ShapeOptionsForm()
        If Not frm Is Nothing And Not frm.IsDisposed Then
            Dim r As DialogResult = frm.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Clamps the tolerance into the range 1 to 10 before saving it. For example, 0.5 is stored as
    ''' 1, 25 as 10 and 3.5 unchanged. A NaN input fails both comparisons and is stored as given.
    ''' </summary>
    Public Function SetCurveDensificationTolerance(ByVal dTol As Double) As Integer
        Try
            If dTol < 1 Then
                SettingsAccess.Settings.curvesDensificationTolerance = 1
            ElseIf dTol > 10 Then
                SettingsAccess.Settings.curvesDensificationTolerance = 10
            Else
                SettingsAccess.Settings.curvesDensificationTolerance = dTol
            End If
            ' The value is persisted only if Save succeeds. If Save throws, the Catch below
            ' overrides the in-memory value.
            SettingsAccess.Settings.Save()
            Return 0
        Catch oEx As Exception
            ' On any failure the in-memory tolerance is set to 2 without saving it, and 1 is
            ' returned.
            SettingsAccess.Settings.curvesDensificationTolerance = 2
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Stores the progress-dialog flag and persists it. If Save throws, the flag has already
    ''' changed in memory, yet 1 is returned.
    ''' </summary>
    Public Function UseProgressDialog(ByVal bUse As Boolean) As Integer

        Try
            If bUse Then
                SettingsAccess.Settings.useProgress = True
            Else
                SettingsAccess.Settings.useProgress = False
            End If
            SettingsAccess.Settings.Save()
            Return 0
        Catch oEx As Exception
            Return 1
        End Try

    End Function


    ''' <summary>
    ''' Stores the flag that selects memory for temporary data and saves the settings. Failure to
    ''' save returns 1 with the in-memory flag already changed.
    ''' </summary>
    Public Function UseMemoryForTempData(ByVal bUse As Boolean) As Integer

        Try
            If bUse Then
                SettingsAccess.Settings.useMemory = True
            Else
                SettingsAccess.Settings.useMemory = False
            End If
            SettingsAccess.Settings.Save()
            Return 0
        Catch oEx As Exception
            Return 1
        End Try

    End Function


    ''' <summary>
    ''' Lets callers add a log entry under their own function name. It uses False as the third
    ''' argument, the same as the input-validation entries in this class.
    ''' </summary>
    Public Function WriteLogEntry(ByVal sMessage As String, ByVal sFunction As String) As Integer
        Try
            GeneralConstants.WriteToLogFile(sMessage, sFunction, False)
            Return 0
        Catch oEx As Exception
            Return 1
        End Try
    End Function


    ''' <summary>
    ''' Accepts sPath only when the folder exists and is not read-only. Otherwise it tells the user
    ''' with a message box and falls back to FolderValidator.RestoreDefaultFolder. The return code
    ''' then reflects whether the change or the restore succeeded, so a rejected path can still
    ''' return 0.
    ''' </summary>
    Public Function SetTempFolder(ByVal sPath As String) As Integer

        Try
            Dim bFolderChangedOk As Boolean
            If My.Computer.FileSystem.DirectoryExists(sPath) Then
                Dim info As DirectoryInfo = My.Computer.FileSystem.GetDirectoryInfo(sPath)
                ' Tests the ReadOnly bit of the attribute mask. For example, Directory plus
                ' ReadOnly is 16 + 1 = 17, and 17 And 1 = 1, which is greater than 0.
                If (CInt(info.Attributes) And FileAttributes.ReadOnly) > 0 Then
                    Dim msgReadOnly As MsgBoxResult = MsgBox("Temp folder you specified is read-only.  Please specify a different temp folder.")
                    bFolderChangedOk = FolderValidator.RestoreDefaultFolder()
                Else
                    ' Only an existing, writable folder is passed on to be stored under the
                    ' "TempPath" key.
                    bFolderChangedOk = FolderValidator.ChangeFolder("TempPath", sPath)
                End If
            Else
                Dim msgNonExistent As MsgBoxResult = MsgBox("Specified temp folder cannot be accessed or does not exist.  Please specify a different temp folder (in read-write mode).")
                bFolderChangedOk = FolderValidator.RestoreDefaultFolder()
            End If

            ' Converts the Boolean result from FolderValidator into the class's 0 and 1
            ' convention.
            If bFolderChangedOk Then
                Return 0
            Else
                Return 1
            End If
        Catch oEx As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Returns 0 only for a full license level. A partial license with the extension, or any
    ''' exception, gives 1.
    ''' </summary>
    Public Function IsLicensed() As Integer
        Try
            If LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                Return 0
            Else
                Return 1
            End If
        Catch oEx As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Reads a key file and hands its contents to LicenseState.ApplyLicenseKey, then shows the
    ''' message text for the result code it gets back. It refuses outright when
    ''' AppConstants._limitsApplied is set.
    ''' </summary>
    Public Function LoadLicenseKey(ByVal sFileName As String) As Integer

        Try
            If AppConstants._limitsApplied Then
                MsgBox("Cannot apply license.  You already have a RUNTIME license active.", vbOKOnly, "VelriVan ETL Tools")
                Return 1
            End If

            ' Stays empty if the file does not exist, and ApplyLicenseKey is still called with it.
            Dim sLicFileContent As String = String.Empty
            Dim sLicResult As String = String.Empty

            'Read license from file
            Dim fi As New FileInfo(sFileName)
            If fi.Exists Then
                Dim sr As StreamReader = fi.OpenText
                ' Peek returns -1 at the end of the stream. The lines are concatenated without any
                ' line breaks, so a key split across several lines comes through as one string.
                Do While sr.Peek >= 0
                    sLicFileContent = sLicFileContent & sr.ReadLine
                Loop
                sr.Close()
            End If

            'Check key
            Dim bLicIsValid As Boolean = LicenseState.ApplyLicenseKey(sLicFileContent, sLicResult)

            'Show result
            Dim msgResult As MsgBoxResult = MsgBox(LookupTables.GetMessageText(sLicResult), vbOKOnly, "VelriVan ETL Tools")

            ' Reaching this point returns 0 whatever bLicIsValid holds. The key's validity reaches
            ' the user only through the message box above.
            Return 0

        Catch oEx As Exception
            ' Any exception is shown to the user rather than logged, and 1 is returned.
            Dim msgError As MsgBoxResult = MsgBox(oEx.Message, vbOKOnly, "VelriVan ETL Tools")
            Return 1
        End Try

    End Function

    ''' <summary>
    ''' Maps the Boolean from LicenseState.Release to 0 for success and 1 for failure. An exception
    ''' also gives 1.
    ''' </summary>
    Public Function ReleaseLicense() As Integer
        Try
            If LicenseState.Release() Then
                Return 0
            Else
                Return 1
            End If
        Catch oEx As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Stores the debug-run flag and saves the settings. The flag stays changed in memory even when
    ''' saving fails and 1 is returned.
    ''' </summary>
    Public Function runInDebug(ByVal bUse As Boolean) As Integer

        Try
            If bUse Then
                SettingsAccess.Settings.runInDebug = True
            Else
                SettingsAccess.Settings.runInDebug = False
            End If
            SettingsAccess.Settings.Save()
            Return 0
        Catch oEx As Exception
            Return 1
        End Try

    End Function


    ''' <summary>
    ''' Removes polygons from a polygon dataset using one of three methods, with the criterion fixed
    ''' at "Area". Unlike the conversions, a partial license with the extension is further limited
    ''' by record count. The method, expression and join field are validated only after the license
    ''' and output checks pass.
    ''' </summary>
    Public Function Eliminate(ByVal sInDatasetName As String,
                              ByVal sOutFName As String,
                              ByVal sEliminationMethod As String,
                              ByVal sExpression As String,
                              Optional ByVal sJoinField As String = "") As Integer

        ' Name used in every log and transaction entry from this method.
        Dim sFunctionName As String = "Eliminate"
        Dim sProcLogPath As String = "Eliminate"
        Dim sResultFileName As String = "\Eliminate_info.xml"

        Dim bLicenseOk As Boolean
        Dim bGP11 As Boolean = False
        Dim bGP12 As Boolean = False
        Dim pFC As DatasetHandle = Nothing

        Try

            Dim sLicMsg As String = String.Empty

            'Dataset check
            pFC = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' The input must open before its geometry type and feature count can be read.
            If pFC Is Nothing Then
                GeneralConstants.WriteToLogFile("Cannot find dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If

            'Geometry type check
            If DatasetKind.GetGeometryType(pFC).Replace("Multi", "") <> "Polygon" Then
                ' Polygon and multipolygon inputs pass, because "Multi" is stripped before the
                ' comparison.
                GeneralConstants.WriteToLogFile("Input dataset must be a polygon dataset." & vbCrLf & NativeMethods.GetLastErrorMessage(), sFunctionName, False)
                Return 1
            End If

            ' Always "Area". It is forwarded as the criterion argument to EliminatePolygons.
            Dim sCriterion As String = "Area"

            'Tool logic
            LicenseChecker.RefreshLicense()

            'Check license limits, if any
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                ' A weighted CountBuffer sum other than 10 refuses the run here, just as in the
                ' conversion methods.
                Dim bIsLicensed As Boolean = LicenseChecker.ReportLicenseProblem("VelriVan ETL Tools")
                sLicMsg = "OK Advanced"
                bLicenseOk = False

            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The argument 1 asks GDAL to count features even when that requires a
                        ' full scan, so the limit below is applied to an exact count.
                        Dim lFeatureCount As Long = pFC.ActiveLayer.GetFeatureCount(1)
                        ' The limit is strict: 100 records pass and 101 are refused.
                        If lFeatureCount > 100 Then
                            sLicMsg = "Number of records exceeds the limit set in the license, 100. Processing cannot continue."
                            bLicenseOk = False
                        Else
                            bLicenseOk = True
                        End If
                    Else
                        ' Here the "Fixed license not found" message is set only when the
                        ' extension is also missing, since that is the only case in which it
                        ' causes a refusal.
                        sLicMsg = "Fixed license not found."
                        bLicenseOk = False
                    End If
                Else
                    bLicenseOk = True
                End If

            End If

            'Output check
            If bLicenseOk Then
                'Check output name
                If DatasetHandle.OutputExists(sOutFName) Then
                    ' An existing output name replaces any license message and stops the run.
                    sLicMsg = "Invalid output dataset name."
                    bLicenseOk = False
                Else
                    bLicenseOk = True
                End If
            End If

            'Check memory handling
            Dim bSetup As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSetup = EnvironmentSetup.InitializeEnvironment()

            If bLicenseOk Then
                ' Method, expression and join field are validated only after the license and
                ' output-name checks have passed.
                GeneralConstants.WriteToLogFile("Creating output dataset...", sFunctionName, True)

                'Exec function
                If (sEliminationMethod = "SizeBased" _
                                Or sEliminationMethod = "ReplaceByNeighbor" _
                                Or sEliminationMethod = "AttributeBased") Then
                Else
                    ' This return and the two below skip WriteTransactionLogEntry and the closing empty log
                    ' entry that the other outcomes write.
                    GeneralConstants.WriteToLogFile("Invalid elimination method.", sFunctionName, False)
                    Return 1
                End If

                ' In VB, a Nothing string compares equal to "", so a missing expression is
                ' rejected here too.
                If sExpression = "" Then
                    GeneralConstants.WriteToLogFile("Size criterion or filter expression is not valid.", sFunctionName, False)
                    Return 1
                End If

                ' The join field is required only for AttributeBased. For SizeBased and
                ' ReplaceByNeighbor, an empty join field is passed through.
                If sEliminationMethod = "AttributeBased" Then
                    If sJoinField = "" Then
                        GeneralConstants.WriteToLogFile("Invalid join field.", sFunctionName, False)
                        Return 1
                    End If
                End If

                ' Besides the caller's values, EliminatePolygons receives the fixed "Area"
                ' criterion, a literal 0 and an empty last argument.
                Dim pOutDS As DatasetHandle = GeoprocessingTools.EliminatePolygons(pFC, sOutFName, sCriterion, sEliminationMethod, sExpression, 0, sJoinField, "")
                If Not pOutDS Is Nothing Then
                    'Dispose GDAL objects
                    pOutDS.ActiveLayer.Dispose()
                    pOutDS.Dataset.Dispose()

                    'Save in proc log
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile("Done.", sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                    GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                GeneralConstants.WriteToLogFile("ERROR: " & sLicMsg, sFunctionName, True)
                GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch oEx As Exception
            ' Exceptions from validation, the feature count or elimination are logged, and 1 is
            ' returned.
            GeneralConstants.WriteToLogFile(oEx.Message & NativeMethods.GetLastErrorMessage(), sFunctionName, True)
            Return 1
        Finally
            ' Releases the input handle on every exit, including the validation returns above.
            ReleaseDataset(pFC)
        End Try

    End Function

End Class
End Namespace
