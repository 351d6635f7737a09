' Wraps feature-generation routines: random points placed along line features, point and polygon
' grids built either from an extent or from an origin with row and column counts, and cluster
' polygons built from point features. Every public function follows the same sequence: open and
' vet any input or reference dataset, refresh and test the license, refuse an output name that
' already exists, initialise the environment, call one generator, then dispose the returned handle
' and write transaction and log entries. Each returns 0 only when the generator hands back a
' dataset, and 1 on any rejection, Nothing result or exception. The input or reference handle is
' declared before Try so that Finally can release it on every exit path.
Option Strict Off
Option Explicit On

Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

    ''' <summary>
    ''' generate a point dataset from random points along line arcs.
    ''' </summary>
    ''' <param name="sInDatasetName">name of input linear dataset.</param>
    ''' <param name="sOutFName">name of output point file.</param>
    ''' <param name="iNumberPoints">(optional) number of points to generate..</param>
    ''' <param name="sNumberPointsField">(optional) field containing number of points to generate.</param>
    ''' <param name="dMinDistanceToEnds">(optional) minimum distance from line vertices/ends for points.</param>
    ''' <param name="sDistToEndField">(optional)  optional field containing value for minimum distance from line vertices/ends for points.</param>
    ''' <returns>Integer status code.  0=Success, 1=failure.</returns>
    Public Function RandomPointsOnPolylines(ByVal sInDatasetName As String, ByVal sOutFName As String, Optional ByVal iNumberPoints As Integer = 0,
    Optional ByVal sNumberPointsField As String = "", Optional ByVal dMinDistanceToEnds As Double = 0, Optional ByVal sDistToEndField As String = "") As Integer

        ' ProcName tags every log line and transaction record this function writes, so entries can
        ' be traced back to this routine.
        Dim ProcName As String = gsProjectName & ".CYVOVOOutRun.RandomPointsOnPolylines"
        Dim ProcNameEngl As String = gcProjNameEngl & ".CYVOVOOutRun.RandomPointsOnPolylines"
        Dim sErrorString As String = ""

        Dim bSuccess As Boolean
        Dim bOKToRun As Boolean = False
        Dim bRunLicenseObtained As Boolean = False
        ' Declared outside the Try so the Finally block can release it after an early Return or an
        ' exception, not only after a normal finish.
        Dim pLineDS As DatasetHandle = Nothing
        Try
            Dim sMessage As String = String.Empty
            Dim bProjectionOK As Boolean
            Dim sMsg As String
            Dim bFeatureLicensed As Boolean
            Dim lValue As Long
            Dim LineOutput As DatasetHandle

            ' The open result is tested for Nothing immediately, and the native last-error text is
            ' appended to the log message so the underlying cause is kept alongside the generic
            ' text.
            pLineDS = DatasetHandle.OpenDataset(sInDatasetName, "")

            If pLineDS Is Nothing Then
                sMsg = "Unable to retrieve input dataset information." & NativeMethods.GetLastErrorMessage()
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                Return 1
            End If

            ' Only inputs whose reported type equals the decoded type string go further; any other
            ' type is logged and rejected before any license work or output checks are done.
            If DatasetKind.GetDatasetType(pLineDS) <> StringDecoder.Decode(773) Then
                sMsg = "Only shapefile dataset format is suported." & NativeMethods.GetLastErrorMessage()
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                Return 1
            End If


            'get license and check limitations or reject
            LicenseChecker.RefreshLicense()
            ' The license gate needs twice CountBuffer(5) plus CountBuffer(2) plus CountBuffer(9)
            ' to total exactly 10, and any other total reports a license problem and blocks the
            ' run. A valid but non-full license is then allowed only with the extension, and only
            ' for small inputs.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bFeatureLicensed = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bOKToRun = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    ' The feature count comes from the active layer and the limit is strict: an
                    ' input of 100 features runs, while one of 101 is refused with the limit
                    ' message.
                    lValue = pLineDS.ActiveLayer.GetFeatureCount(1)
                    If lValue > 100 Then
                        sMessage = StringDecoder.Decode(55755)
                        bOKToRun = False
                    Else
                        bOKToRun = True
                    End If
                Else
                    ' With neither a full license nor the extension the run is refused, and
                    ' sMessage carries the reason into the failure log written further down.
                    sMessage = StringDecoder.Decode(55866)
                    bOKToRun = False
                End If
            Else
                bOKToRun = True
            End If

            ' The existence check runs only when the license already allows the run, so its
            ' message replaces the license text only on runs that passed the license gate.
            If bOKToRun Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = " Output file already exists."
                    bOKToRun = False
                Else
                    bOKToRun = True
                End If
            End If

            ' Environment initialisation runs on every path that reaches this point, including
            ' runs that are already refused.
            bProjectionOK = EnvironmentSetup.InitializeEnvironment()
            bProjectionOK = EnvironmentSetup.InitializeEnvironment()


            If bOKToRun Then
                sMsg = StringDecoder.Decode(42845)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                ' The fixed point count and its field, and the fixed end distance and its field,
                ' are all forwarded unchanged along with the open input handle, so the choice
                ' between a fixed value and a per-feature field is made inside FeatureGenerator,
                ' not here.
                LineOutput = FeatureGenerator.CreateRandomPointsOnPolylines(pLineDS, sOutFName,
                                                                          sNumberPointsField, iNumberPoints,
                                                                           dMinDistanceToEnds, sDistToEndField, 1000000)

                ' A Nothing result is the only failure signal from the generator. On this path
                ' sMessage is still empty, so the failure log holds only the generic prefix.
                If Not LineOutput Is Nothing Then
                    ' The layer is disposed before the dataset that owns it, and only on success;
                    ' the output handle is not kept once this function returns.
                    LineOutput.ActiveLayer.Dispose()
                    LineOutput.Dataset.Dispose()

                    ' CStr(True) records the outcome as the text "True", and the input and output
                    ' names identify the run in the transaction log.
                    GeneralConstants.WriteTransactionLogEntry(ProcName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sMsg = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    ' This closing entry is written with an empty procedure name, unlike the entry
                    ' before it.
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(ProcName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sMsg = StringDecoder.Decode(36796) & sMessage
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If
            Else
                ' A refused run writes no transaction entry; only the log lines are written, with
                ' sMessage giving the license or existing-output reason.
                sMsg = StringDecoder.Decode(36796) & sMessage
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                sMsg = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                Return 1
            End If


        Catch ex As Exception
            ' Any exception, including one from the open, type or license calls, is logged with
            ' the native last error and mapped to status 1.
            Dim sMsg As String = ex.Message & NativeMethods.GetLastErrorMessage()
            bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
            Return 1
        Finally
            ' Runs on every exit, including the early returns for a failed open or a wrong dataset
            ' type.
            ReleaseDataset(pLineDS)
        End Try

    End Function


    ''' <summary>
    ''' create a point grid datsaet with specified extents, grid type and cell size.  
    ''' </summary>
    ''' <param name="sOutFName">name of output grid dataset .</param>
    ''' <param name="sGridType">type of grid to be generated, i.e. CELL CENTRE, INTERSECTION.</param>
    ''' <param name="dCellSizeX">cell size in X direction.</param>
    ''' <param name="dCellSizeY">cell size in Y direction.</param>
    ''' <param name="bExtentsFromReferenceDataset">flag indicating if extents is to be obstained from a reference dataset or specified.</param>
    ''' <param name="sReferenceDatasetName">(optional) if extents are to be obtained from reference dataset, dataset from which extents are obtained.</param>
    ''' <param name="dMinX">(optional) if extents are to be specified, minimum x for extent.</param>
    ''' <param name="dMinY">(optional) if extents are to be specified, minimum y for extent.</param>
    ''' <param name="dMaxX">(optional) if extents are to be specified, maxx for extent.</param>
    ''' <param name="dMaxY">(optional) if extents are to be specified, maxy for extent.</param>
    ''' <returns>Integer status code.  0=Success, 1=failure.</returns>
    Public Function PointGridExtent(ByVal sOutFName As String,
        ByVal sGridType As String,
        ByVal dCellSizeX As Double,
        ByVal dCellSizeY As Double,
        ByVal bExtentsFromReferenceDataset As Boolean,
        Optional ByVal sReferenceDatasetName As String = "",
        Optional ByVal dMinX As Double = 0,
        Optional ByVal dMinY As Double = 0,
        Optional ByVal dMaxX As Double = 0,
        Optional ByVal dMaxY As Double = 0) As Integer

        ' ProcName prefixes every log and transaction entry written by this function.
        Dim ProcName As String = gsProjectName & ".CYVOVOOutRun.PointGridExtent"
        Dim ProcNameEngl As String = gcProjNameEngl & ".CYVOVOOutRun.PointGridExtent"
        Dim sErrorString As String = ""

        Dim bSuccess As Boolean
        Dim bOKToRun As Boolean
        Dim sMessage As String = String.Empty
        ' The reference handle may stay Nothing when no name is given, and Finally still passes it
        ' to ReleaseDataset.
        Dim pRefDS As DatasetHandle = Nothing
        Try
            Dim pExtent As Envelope
            Dim pRefSpatialRef As OSGeo.OSR.SpatialReference
            Dim bProjectionOK As Boolean
            Dim bFeatureLicensed As Boolean

            ' Under Option Strict Off the length is converted to text, trimmed and compared
            ' numerically, so only an empty name skips the open. A Nothing name throws at .Length
            ' and ends in the Catch, which returns 1.
            If Trim(sReferenceDatasetName.Length) = 0 Then
                pRefDS = Nothing
            Else
                pRefDS = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            End If

            ' When extents come from the reference dataset, that dataset must have opened, and
            ' both the extent and the spatial reference are taken from it.
            If bExtentsFromReferenceDataset Then
                If pRefDS Is Nothing Then
                    Dim sMsg As String = StringDecoder.Decode(56970) & NativeMethods.GetLastErrorMessage()
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                    Return 1
                Else
                    pRefSpatialRef = pRefDS.ActiveLayer.GetSpatialRef()
                    pExtent = pRefDS.GetExtent()
                    ' A reference extent with zero or negative width or height, such as that of a
                    ' single point, is rejected because no grid cells could fit inside it.
                    If pExtent.Width() <= 0 Or pExtent.Height() <= 0 Then
                        Dim sMsg As String = StringDecoder.Decode(30998) & NativeMethods.GetLastErrorMessage()
                        bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                        Return 1
                    End If
                End If
            Else
                ' Bounds are passed as the X pair then the Y pair. If all four optional bounds are
                ' left at their default of 0, the envelope has no area and the check below rejects
                ' it.
                pExtent = New Envelope(dMinX, dMaxX, dMinY, dMaxY)
                If pExtent.Width() <= 0 Or pExtent.Height() <= 0 Then
                    Dim sMsg As String = StringDecoder.Decode(30998) & NativeMethods.GetLastErrorMessage()
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                    Return 1
                Else
                    ' With explicit extents the reference dataset is optional. When none opened, a
                    ' notice is logged but the run continues with a Nothing spatial reference.
                    If pRefDS Is Nothing Then
                        Dim sMsg As String = StringDecoder.Decode(57013) & NativeMethods.GetLastErrorMessage()
                        bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                        pRefSpatialRef = Nothing
                    Else
                        pRefSpatialRef = pRefDS.ActiveLayer.GetSpatialRef()
                    End If
                End If
            End If

            'get license and check limitations or reject
            LicenseChecker.RefreshLicense()
            ' The license gate is the same weighted-count test, but a non-full license with the
            ' extension is allowed with no feature-count limit, since there is no input dataset to
            ' count.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bFeatureLicensed = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bOKToRun = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                ' sMessage is set before it is known whether the run is allowed, so an allowed
                ' limited-license run that later fails in the generator carries this text into its
                ' failure log.
                sMessage = StringDecoder.Decode(55866)
                If LicenseState.HasExtension Then
                    bOKToRun = True
                Else
                    bOKToRun = False
                End If
            Else
                bOKToRun = True
            End If

            If bOKToRun Then
                ' An existing output blocks the run and its message replaces any license text
                ' already held in sMessage.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = " Output file already exists."
                    bOKToRun = False
                Else
                    bOKToRun = True
                End If
            End If

            bProjectionOK = EnvironmentSetup.InitializeEnvironment()
            bProjectionOK = EnvironmentSetup.InitializeEnvironment()


            If bOKToRun Then
                Dim sMsg As String = StringDecoder.Decode(42845)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                Dim PointGrid As DatasetHandle
                ' pExtent and pRefSpatialRef are assigned on every path that reaches this call,
                ' because each branch that leaves pExtent unset returns first.
                PointGrid = FeatureGenerator.CreatePointGrid(sOutFName, sGridType, dCellSizeX, dCellSizeY, pExtent, pRefSpatialRef)
                If Not PointGrid Is Nothing Then
                    ' Only the returned handle's layer and dataset are disposed here; the
                    ' reference handle is released in Finally.
                    PointGrid.ActiveLayer.Dispose()
                    PointGrid.Dataset.Dispose()

                    ' With no input dataset, the transaction entry records an empty input name and
                    ' only the output name.
                    GeneralConstants.WriteTransactionLogEntry(ProcName, "", sOutFName, CStr(True), "", "")
                    sMsg = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(ProcName, "", sOutFName, CStr(False), "", "")
                    sMsg = StringDecoder.Decode(36796) & sMessage
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If
            Else
                ' Rejected runs log the decoded prefix followed by the reason, then the closing
                ' entry with no procedure name.
                Dim sMsg As String = StringDecoder.Decode(36796) & sMessage
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                sMsg = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                Return 1
            End If


        Catch ex As Exception
            ' Exceptions are logged with the native last error and turned into status 1, never
            ' rethrown.
            Dim sMsg As String = ex.Message & NativeMethods.GetLastErrorMessage()
            bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
            Return 1
        Finally
            ' Runs on every exit, whether or not a reference dataset was opened.
            ReleaseDataset(pRefDS)
        End Try

    End Function

    ''' <summary>
    ''' create a point grid datsaet with specified extents, grid type and cell size.  
    ''' </summary>
    ''' <param name="sOutFName">name of output grid dataset .</param>
    ''' <param name="sGridType">type of grid to be generated, i.e. CELL CENTRE, INTERSECTION.</param>
    ''' <param name="dCellSizeX">cell size in X direction.</param>
    ''' <param name="dCellSizeY">cell size in Y direction.</param>
    ''' <param name="iNumColumns">number of columns in grid.</param>
    ''' <param name="iNumRows">number of rows in grid.</param>
    ''' <param name="bOriginFromReferenceDataset">flag indicating if origin is to be obstained from a reference dataset or specified.</param>
    ''' <param name="sReferenceDatasetName">(optional) if origin are to be obtained from reference dataset, dataset from which origin are obtained.</param>
    ''' <param name="dLowerLeftX">(optional) if origin is to be specified, origin X coordinate.</param>
    ''' <param name="dLowerLeftY">(optional) if origin is to be specified, origin Y coordinate.</param>
    ''' <returns>Integer status code.  0=Success, 1=failure.</returns>
    Public Function PointGridOrigin(ByVal sOutFName As String,
        ByVal sGridType As String,
        ByVal dCellSizeX As Double,
        ByVal dCellSizeY As Double,
        ByVal iNumColumns As Integer,
        ByVal iNumRows As Integer,
        ByVal bOriginFromReferenceDataset As Boolean,
        Optional ByVal sReferenceDatasetName As String = "",
        Optional ByVal dLowerLeftX As Double = 0,
        Optional ByVal dLowerLeftY As Double = 0) As Integer

        ' ProcName prefixes every log and transaction entry written by this function.
        Dim ProcName As String = gsProjectName & ".CYVOVOOutRun.PointGridOrigin"
        Dim ProcNameEngl As String = gcProjNameEngl & ".CYVOVOOutRun.PointGridExtent"
        Dim sErrorString As String = ""

        Dim bSuccess As Boolean
        Dim bOKToRun As Boolean
        Dim sMessage As String = String.Empty
        Dim pRefDS As DatasetHandle = Nothing
        Try
            Dim pExtent As Envelope
            Dim pRefSpatialRef As OSGeo.OSR.SpatialReference
            Dim bProjectionOK As Boolean
            Dim bFeatureLicensed As Boolean

            ' Only an empty name skips opening the reference dataset; a Nothing name throws here
            ' and is caught, returning 1.
            If Trim(sReferenceDatasetName.Length) = 0 Then
                pRefDS = Nothing
            Else
                pRefDS = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            End If


            ' When the origin comes from the reference dataset, that dataset must have opened, and
            ' it supplies both the spatial reference and the lower-left corner.
            If bOriginFromReferenceDataset Then
                If pRefDS Is Nothing Then
                    Dim sMsg As String = StringDecoder.Decode(56970) & NativeMethods.GetLastErrorMessage()
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                    Return 1
                Else
                    pRefSpatialRef = pRefDS.ActiveLayer.GetSpatialRef()
                    ' No width or height test is made in this variant, because only the extent's
                    ' minimum corner is used.
                    pExtent = pRefDS.GetExtent()
                    ' The reference extent's lower-left corner replaces the passed origin; for an
                    ' extent with MinX 500 and MinY 200 the grid origin becomes (500, 200). The
                    ' parameters are ByVal, so the caller's values are untouched.
                    dLowerLeftX = pExtent.MinX
                    dLowerLeftY = pExtent.MinY

                End If
            Else
                ' With an explicit origin the reference dataset only supplies a spatial reference.
                ' Without one, a notice is logged and the run continues with Nothing.
                If pRefDS Is Nothing Then
                    Dim sMsg As String = StringDecoder.Decode(57013) & NativeMethods.GetLastErrorMessage()
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                    pRefSpatialRef = Nothing
                Else
                    pRefSpatialRef = pRefDS.ActiveLayer.GetSpatialRef()
                End If
            End If

            'get license and check limitations or reject
            LicenseChecker.RefreshLicense()
            ' Same license gate as the extent-based grid: a non-full license passes only with the
            ' extension, and there is no feature-count limit.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bFeatureLicensed = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bOKToRun = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                ' Set before the extension test, so this text survives into the failure log of an
                ' allowed limited-license run unless an existing output replaces it.
                sMessage = StringDecoder.Decode(55866)
                If LicenseState.HasExtension Then
                    bOKToRun = True
                Else
                    bOKToRun = False
                End If
            Else
                bOKToRun = True
            End If

            If bOKToRun Then
                ' An existing output blocks the run and its message replaces any earlier license
                ' text in sMessage.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = " Output file already exists."
                    bOKToRun = False
                Else
                    bOKToRun = True
                End If
            End If

            bProjectionOK = EnvironmentSetup.InitializeEnvironment()
            bProjectionOK = EnvironmentSetup.InitializeEnvironment()


            If bOKToRun Then
                Dim sMsg As String = StringDecoder.Decode(42845)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                Dim PointGrid As DatasetHandle
                ' No extent is passed here; the generator receives the origin, the column and row
                ' counts and the cell sizes, and the grid's coverage follows from those.
                PointGrid = FeatureGenerator.CreatePointGrid(sOutFName, sGridType, dLowerLeftX, dLowerLeftY, iNumColumns, iNumRows,
                                                                   dCellSizeX, dCellSizeY, pRefSpatialRef)
                If Not PointGrid Is Nothing Then
                    PointGrid.ActiveLayer.Dispose()
                    PointGrid.Dataset.Dispose()

                    ' The transaction entry records an empty input name because grids are built
                    ' without an input dataset.
                    GeneralConstants.WriteTransactionLogEntry(ProcName, "", sOutFName, CStr(True), "", "")
                    sMsg = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(ProcName, "", sOutFName, CStr(False), "", "")
                    sMsg = StringDecoder.Decode(36796) & sMessage
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If
            Else
                ' A refused run logs the reason held in sMessage and writes no transaction entry.
                Dim sMsg As String = StringDecoder.Decode(36796) & sMessage
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                sMsg = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                Return 1
            End If


        Catch ex As Exception
            ' Any exception, including the NullReferenceException from a Nothing reference name,
            ' ends here with status 1.
            Dim sMsg As String = ex.Message & NativeMethods.GetLastErrorMessage()
            bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
            Return 1
        Finally
            ' Runs on every exit path, including the early return when the reference dataset could
            ' not be opened.
            ReleaseDataset(pRefDS)
        End Try

    End Function


    ''' <summary>
    ''' create a polygon grid datsaet with specified extents, grid type and cell size.  
    ''' </summary>
    ''' <param name="sOutFName">name of output grid dataset .</param>
    ''' <param name="sGridType">type of grid to be generated, i.e. SQUARE or HEXAGON.</param>
    ''' <param name="dCellSizeX">cell size in X direction.</param>
    ''' <param name="dCellSizeY">cell size in Y direction.</param>
    ''' <param name="bExtentsFromReferenceDataset">flag indicating if extents is to be obstained from a reference dataset or specified.</param>
    ''' <param name="sReferenceDatasetName">(optional) if extents are to be obtained from reference dataset, dataset from which extents are obtained.</param>
    ''' <param name="dMinX">(optional) if extents are to be specified, minimum x for extent.</param>
    ''' <param name="dMinY">(optional) if extents are to be specified, minimum y for extent.</param>
    ''' <param name="dMaxX">(optional) if extents are to be specified, maxx for extent.</param>
    ''' <param name="dMaxY">(optional) if extents are to be specified, maxy for extent.</param>
    ''' <returns>Integer status code.  0=Success, 1=failure.</returns>
    Public Function VectorGridExtent(ByVal sOutFName As String, ByVal sGridType As String,
        ByVal dCellSizeX As Double, ByVal dCellSizeY As Double,
        ByVal bExtentsFromReferenceDataset As Boolean,
        Optional ByVal sReferenceDatasetName As String = "", Optional ByVal dMinX As Double = 0, Optional ByVal dMinY As Double = 0,
        Optional ByVal dMaxX As Double = 0, Optional ByVal dMaxY As Double = 0) As Integer

        ' ProcName prefixes every log and transaction entry written by this function.
        Dim ProcName As String = gsProjectName & ".CYVOVOOutRun.VectorGridExtent"
        Dim ProcNameEngl As String = gcProjNameEngl & ".CYVOVOOutRun.VectorGridExtent"
        Dim sErrorString As String = ""

        Dim bSuccess As Boolean
        Dim bOKToRun As Boolean
        Dim sMessage As String = String.Empty
        Dim pRefDS As DatasetHandle = Nothing
        Try
            Dim pExtent As Envelope
            Dim pRefSpatialRef As OSGeo.OSR.SpatialReference
            Dim bProjectionOK As Boolean
            Dim bFeatureLicensed As Boolean

            ' The trimmed length is compared numerically, so only an empty reference name leaves
            ' pRefDS as Nothing.
            If Trim(sReferenceDatasetName.Length) = 0 Then
                pRefDS = Nothing
            Else
                pRefDS = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            End If


            ' Extents from the reference dataset need it to be open; both the extent and the
            ' spatial reference are read from it.
            If bExtentsFromReferenceDataset Then
                If pRefDS Is Nothing Then
                    Dim sMsg As String = StringDecoder.Decode(56970) & NativeMethods.GetLastErrorMessage()
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                    Return 1
                Else
                    pRefSpatialRef = pRefDS.ActiveLayer.GetSpatialRef()
                    pExtent = pRefDS.GetExtent()
                    ' A degenerate reference extent with no width or no height is rejected, since
                    ' no polygon cells could be laid out inside it.
                    If pExtent.Width() <= 0 Or pExtent.Height() <= 0 Then
                        Dim sMsg As String = StringDecoder.Decode(30998) & NativeMethods.GetLastErrorMessage()
                        bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                        Return 1
                    End If
                End If
            Else
                ' Explicit bounds go in as MinX, MaxX, then MinY, MaxY. With all four defaults of
                ' 0 the extent has no area and is rejected.
                pExtent = New Envelope(dMinX, dMaxX, dMinY, dMaxY)
                If pExtent.Width() <= 0 Or pExtent.Height() <= 0 Then
                    Dim sMsg As String = StringDecoder.Decode(30998) & NativeMethods.GetLastErrorMessage()
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                    Return 1
                Else
                    ' The reference dataset is optional with explicit bounds; without it, a notice
                    ' is logged and the grid is created with a Nothing spatial reference.
                    If pRefDS Is Nothing Then
                        Dim sMsg As String = StringDecoder.Decode(57013) & NativeMethods.GetLastErrorMessage()
                        bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                        pRefSpatialRef = Nothing
                    Else
                        pRefSpatialRef = pRefDS.ActiveLayer.GetSpatialRef()
                    End If
                End If
            End If


            'get license and check limitations or reject
            LicenseChecker.RefreshLicense()
            ' A valid non-full license with the extension allows this grid with no size limit;
            ' without the extension the run is refused.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bFeatureLicensed = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bOKToRun = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                ' Assigned before the extension test, so an allowed limited-license run that fails
                ' in the generator still logs this text.
                sMessage = StringDecoder.Decode(55866)
                If LicenseState.HasExtension Then
                    bOKToRun = True
                Else
                    bOKToRun = False
                End If
            Else
                bOKToRun = True
            End If

            If bOKToRun Then
                ' An existing output blocks the run, and its message overwrites any license text
                ' in sMessage.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = " Output file already exists."
                    bOKToRun = False
                Else
                    bOKToRun = True
                End If
            End If

            bProjectionOK = EnvironmentSetup.InitializeEnvironment()
            bProjectionOK = EnvironmentSetup.InitializeEnvironment()


            If bOKToRun Then
                Dim sMsg As String = StringDecoder.Decode(42845)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                Dim VectorGrid As DatasetHandle
                ' pExtent and pRefSpatialRef are set on every path that gets here, because any
                ' branch that cannot set pExtent returns first.
                VectorGrid = FeatureGenerator.CreateVectorGrid(sOutFName, sGridType, dCellSizeX, dCellSizeY, pExtent, pRefSpatialRef)
                If Not VectorGrid Is Nothing Then
                    ' The output layer is disposed before its dataset, and only when the generator
                    ' returned a handle.
                    VectorGrid.ActiveLayer.Dispose()
                    VectorGrid.Dataset.Dispose()

                    ' No input dataset exists for grids, so the transaction entry carries an empty
                    ' input name.
                    GeneralConstants.WriteTransactionLogEntry(ProcName, "", sOutFName, CStr(True), "", "")
                    sMsg = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(ProcName, "", sOutFName, CStr(False), "", "")
                    sMsg = StringDecoder.Decode(36796) & sMessage
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If
            Else
                ' The refusal reason from sMessage is appended to the decoded failure prefix.
                Dim sMsg As String = StringDecoder.Decode(36796) & sMessage
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                sMsg = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                Return 1
            End If


        Catch ex As Exception
            ' Exceptions are logged with the native last error and mapped to status 1.
            Dim sMsg As String = ex.Message & NativeMethods.GetLastErrorMessage()
            bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
            Return 1
        Finally
            ' Releases the reference handle on every exit, including when it was never opened.
            ReleaseDataset(pRefDS)
        End Try

    End Function

    ''' <summary>
    ''' create a polygon grid datset with specified extents, grid type and cell size.  
    ''' </summary>
    ''' <param name="sOutFName">name of output grid dataset .</param>
    ''' <param name="sGridType">type of grid to be generated, i.e. SQUARE or HEXAGON.</param>
    ''' <param name="dCellSizeX">cell size in X direction.</param>
    ''' <param name="dCellSizeY">cell size in Y direction.</param>
    ''' <param name="iNumColumns">number of columns in grid.</param>
    ''' <param name="iNumRows">number of rows in grid.</param>
    ''' <param name="bOriginFromReferenceDataset">flag indicating if origin is to be obstained from a reference dataset or specified.</param>
    ''' <param name="sReferenceDatasetName">(optional) if origin is to be obtained from reference dataset, dataset from which origin are obtained.</param>
    ''' <param name="dLowerLeftX">(optional) if origin is to be specified, origin X coordinate.</param>
    ''' <param name="dLowerLeftY">(optional) if origin is to be specified, origin Y coordinate.</param>
    ''' <returns>Integer status code.  0=Success, 1=failure.</returns>
    Public Function VectorGridOrigin(ByVal sOutFName As String, ByVal sGridType As String,
        ByVal dCellSizeX As Double, ByVal dCellSizeY As Double,
        ByVal iNumColumns As Integer, ByVal iNumRows As Integer,
        ByVal bOriginFromReferenceDataset As Boolean,
        Optional ByVal sReferenceDatasetName As String = "", Optional ByVal dLowerLeftX As Double = 0, Optional ByVal dLowerLeftY As Double = 0) As Integer

        ' ProcName prefixes every log and transaction entry written by this function.
        Dim ProcName As String = gsProjectName & ".CYVOVOOutRun.VectorGridOrigin"
        Dim ProcNameEngl As String = gcProjNameEngl & ".CYVOVOOutRun.VectorGridExtent"
        Dim sErrorString As String = ""

        Dim bSuccess As Boolean
        Dim bOKToRun As Boolean
        Dim sMessage As String = String.Empty
        Dim pRefDS As DatasetHandle = Nothing
        Try
            Dim pExtent As Envelope
            Dim pRefSpatialRef As OSGeo.OSR.SpatialReference
            Dim bProjectionOK As Boolean
            Dim bFeatureLicensed As Boolean

            ' Only an empty reference name skips the open; a Nothing name throws and is caught as
            ' a failure.
            If Trim(sReferenceDatasetName.Length) = 0 Then
                pRefDS = Nothing
            Else
                pRefDS = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            End If



            ' When the origin comes from the reference dataset, that dataset must be open; it
            ' supplies the spatial reference and the lower-left corner.
            If bOriginFromReferenceDataset Then
                If pRefDS Is Nothing Then
                    Dim sMsg As String = StringDecoder.Decode(56970) & NativeMethods.GetLastErrorMessage()
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                    Return 1
                Else
                    pRefSpatialRef = pRefDS.ActiveLayer.GetSpatialRef()
                    pExtent = pRefDS.GetExtent()
                    ' The extent's minimum corner replaces the passed origin, for example MinX 500
                    ' and MinY 200 give an origin of (500, 200). No width or height test applies
                    ' here.
                    dLowerLeftX = pExtent.MinX
                    dLowerLeftY = pExtent.MinY
                End If
            Else
                ' With an explicit origin the reference dataset is optional; when it is absent a
                ' notice is logged and the spatial reference stays Nothing.
                If pRefDS Is Nothing Then
                    Dim sMsg As String = StringDecoder.Decode(57013) & NativeMethods.GetLastErrorMessage()
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                    pRefSpatialRef = Nothing
                Else
                    pRefSpatialRef = pRefDS.ActiveLayer.GetSpatialRef()
                End If
            End If

            'get license and check limitations or reject
            LicenseChecker.RefreshLicense()
            ' Same license gate as the other grid functions: a limited license needs the
            ' extension, and no feature count is checked.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bFeatureLicensed = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bOKToRun = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                ' Set before the extension test, so this text reaches the failure log of an
                ' allowed run unless an existing output replaces it.
                sMessage = StringDecoder.Decode(55866)
                If LicenseState.HasExtension Then
                    bOKToRun = True
                Else
                    bOKToRun = False
                End If
            Else
                bOKToRun = True
            End If

            If bOKToRun Then
                ' Checked only after the license passes; an existing output name refuses the run.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = " Output file already exists."
                    bOKToRun = False
                Else
                    bOKToRun = True
                End If
            End If

            bProjectionOK = EnvironmentSetup.InitializeEnvironment()
            bProjectionOK = EnvironmentSetup.InitializeEnvironment()


            If bOKToRun Then
                Dim sMsg As String = StringDecoder.Decode(42845)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                Dim VectorGrid As DatasetHandle
                ' The generator gets the origin, the column and row counts and the cell sizes
                ' instead of an extent.
                VectorGrid = FeatureGenerator.CreateVectorGrid(sOutFName, sGridType, dLowerLeftX, dLowerLeftY, iNumColumns, iNumRows,
                                                                   dCellSizeX, dCellSizeY, pRefSpatialRef)
                If Not VectorGrid Is Nothing Then
                    VectorGrid.ActiveLayer.Dispose()
                    VectorGrid.Dataset.Dispose()

                    ' The transaction entry has an empty input name, as with every grid built
                    ' here.
                    GeneralConstants.WriteTransactionLogEntry(ProcName, "", sOutFName, CStr(True), "", "")
                    sMsg = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(ProcName, "", sOutFName, CStr(False), "", "")
                    sMsg = StringDecoder.Decode(36796) & sMessage
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If
            Else
                ' A refused run writes the reason to the log but leaves no transaction entry.
                Dim sMsg As String = StringDecoder.Decode(36796) & sMessage
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                sMsg = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                Return 1
            End If


        Catch ex As Exception
            ' Every exception ends here as status 1, after logging its message and the native last
            ' error.
            Dim sMsg As String = ex.Message & NativeMethods.GetLastErrorMessage()
            bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
            Return 1
        Finally
            ' Runs on every exit, whether or not a reference dataset was opened.
            ReleaseDataset(pRefDS)
        End Try

    End Function

    ''' <summary>
    ''' Generates polygons by clustering points based on specified maximum distance between points.  
    ''' </summary>
    ''' <param name="sInDatasetName">name of input point dataset to be clustered.</param>
    ''' <param name="sOutFName">name of the generated output polygon shapefile.</param>
    ''' <param name="dTol">pixel grid cell size used to reduce output polygon complexity.  zero or negative for no complexity reduction.</param>
    ''' <param name="bRemoveHoles">flag indicating whether or not to remove polygon holes.</param>
    ''' <returns>Integer status code.  0=Success, 1=failure.</returns>
    Public Function PointsToClusterPolygonsS(ByVal sInDatasetName As String,
                                           ByVal sOutFName As String, ByVal dTol As Double, ByVal bRemoveHoles As Boolean) As Integer

        ' ProcName prefixes every log and transaction entry written by this function.
        Dim ProcName As String = gsProjectName & ".CYVOVOOutRun.PointsToClusterPolygonsS"
        Dim ProcNameEngl As String = gcProjNameEngl & ".CYVOVOOutRun.PointsToClusterPolygonsS"
        Dim sErrorString As String = ""

        Dim bSuccess As Boolean
        Dim bOKToRun As Boolean
        Dim sMessage As String = String.Empty
        Dim pDS As DatasetHandle = Nothing
        Try
            Dim bProjectionOK As Boolean
            Dim sMsg As String
            Dim bFeatureLicensed As Boolean
            Dim lValue As Long
            Dim PolyOut As DatasetHandle

            ' The open input handle is passed straight to the polygon builder and released in
            ' Finally.
            pDS = DatasetHandle.OpenDataset(sInDatasetName, "")

            If pDS Is Nothing Then
                sMsg = "Unable to retrieve input dataset information." & NativeMethods.GetLastErrorMessage()
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                Return 1
            End If

            ' Inputs whose reported type does not match the decoded type string are rejected
            ' before the license is checked.
            If DatasetKind.GetDatasetType(pDS) <> StringDecoder.Decode(324) Then
                sMsg = "Only points MapInfoab file dataset format is suported for inpout dataset." & NativeMethods.GetLastErrorMessage()
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                Return 1
            End If


            'get license and check limitations or reject
            LicenseChecker.RefreshLicense()
            ' The weighted-count license test must total exactly 10. A limited license with the
            ' extension is then capped at 100 input features, so 100 points run and 101 are
            ' refused.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bFeatureLicensed = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bOKToRun = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    ' The count comes from the input's active layer, and the limit uses a strict
                    ' greater-than test.
                    lValue = pDS.ActiveLayer.GetFeatureCount(1)
                    If lValue > 100 Then
                        sMessage = StringDecoder.Decode(55755)
                        bOKToRun = False
                    Else
                        bOKToRun = True
                    End If
                Else
                    ' Without a full license or the extension the run is refused, and this reason
                    ' is logged at the end.
                    sMessage = StringDecoder.Decode(55866)
                    bOKToRun = False
                End If
            Else
                bOKToRun = True
            End If

            If bOKToRun Then
                ' An existing output name refuses a run that already passed the license.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = " Output file already exists."
                    bOKToRun = False
                Else
                    bOKToRun = True
                End If
            End If

            ' Initialisation happens whether or not the run was refused.
            bProjectionOK = EnvironmentSetup.InitializeEnvironment()
            bProjectionOK = EnvironmentSetup.InitializeEnvironment()

            If bOKToRun Then
                sMsg = StringDecoder.Decode(42845)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                ' dTol and bRemoveHoles are forwarded unchanged; per the documented contract, a
                ' zero or negative dTol means no complexity reduction.
                PolyOut = GeoprocessingTools.MakePolygonsFromPointsCS(pDS, sOutFName, dTol, bRemoveHoles)
                If Not PolyOut Is Nothing Then
                    PolyOut.ActiveLayer.Dispose()
                    PolyOut.Dataset.Dispose()

                    ' Records the input and output names with the outcome text "True".
                    GeneralConstants.WriteTransactionLogEntry(ProcName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sMsg = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(ProcName, sInDatasetName, sOutFName, CStr(False), "", "")
                    ' sMessage is empty on every allowed path here, so a Nothing result logs only
                    ' the generic prefix.
                    sMsg = StringDecoder.Decode(36796) & sMessage
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If
            Else
                ' Refused runs log the license or existing-output reason held in sMessage.
                sMsg = StringDecoder.Decode(36796) & sMessage
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                sMsg = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions are logged with the native last error and returned as status 1.
            Dim sMsg As String = ex.Message & NativeMethods.GetLastErrorMessage()
            bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
            Return 1
        Finally
            ' Releases the input handle on every exit, including the early type-check return.
            ReleaseDataset(pDS)
        End Try

    End Function

    ''' <summary>
    ''' Generates polygons by clustering points based on specified maximum distance between points.  C for smooth curved boundaries.
    ''' </summary>
    ''' <param name="sInDatasetName">name of input point dataset to be clustered.</param>
    ''' <param name="sOutFName">name of the generated output polygon shapefile.</param>
    ''' <param name="dTol">pixel grid cell size used to reduce output polygon complexity.  zero or negative for no complexity reduction.</param>
    ''' <param name="sClusterPolygonType">Optional, "Convex" or "Concave". default if not specified Convex.  Concave may require substantial processing time.</param>
    ''' <returns>Integer status code.  0=Success, 1=failure.</returns>
    Public Function PointsToClusterPolygonsC(ByVal sInDatasetName As String,
        ByVal sOutFName As String, ByVal dTol As Double, Optional ByVal sClusterPolygonType As String = "Convex") As Integer

        ' ProcNameEngl is used here, unlike in the other functions, because it is passed to the
        ' cluster-polygon builder.
        Dim ProcName As String = gsProjectName & ".CYVOVOOutRun.PointsToClusterPolygonsC"
        Dim ProcNameEngl As String = gcProjNameEngl & ".CYVOVOOutRun.PointsToClusterPolygonsC"
        Dim sErrorString As String = ""

        Dim bSuccess As Boolean
        Dim bOKToRun As Boolean
        Dim sMessage As String = String.Empty
        Dim pDS As DatasetHandle = Nothing
        Try
            Dim bProjectionOK As Boolean
            Dim sMsg As String
            Dim bFeatureLicensed As Boolean
            Dim lValue As Long
            Dim PolyOut As DatasetHandle

            ' The input handle stays open through the build and is released in Finally.
            pDS = DatasetHandle.OpenDataset(sInDatasetName, "")

            If pDS Is Nothing Then
                sMsg = "Unable to retrieve input dataset information." & NativeMethods.GetLastErrorMessage()
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                Return 1
            End If

            ' The input must report the same dataset type as the one the S variant requires,
            ' otherwise the run is rejected.
            If DatasetKind.GetDatasetType(pDS) <> StringDecoder.Decode(324) Then
                sMsg = "Only points MapInfoab file dataset format is suported for inpout dataset." & NativeMethods.GetLastErrorMessage()
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, False)
                Return 1
            End If


            'get license and check limitations or reject
            LicenseChecker.RefreshLicense()
            ' Same gate as the S variant: the weighted sum must equal 10, and a limited license
            ' with the extension is capped at 100 input features.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bFeatureLicensed = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessage = StringDecoder.Decode(55714)
                bOKToRun = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    ' The count is read from the active layer; 101 or more features under a
                    ' limited license refuses the run.
                    lValue = pDS.ActiveLayer.GetFeatureCount(1)
                    If lValue > 100 Then
                        sMessage = StringDecoder.Decode(55755)
                        bOKToRun = False
                    Else
                        bOKToRun = True
                    End If
                Else
                    sMessage = StringDecoder.Decode(55866)
                    bOKToRun = False
                End If
            Else
                bOKToRun = True
            End If

            If bOKToRun Then
                ' An existing output refuses the run and its message replaces sMessage.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessage = " Output file already exists."
                    bOKToRun = False
                Else
                    bOKToRun = True
                End If
            End If

            bProjectionOK = EnvironmentSetup.InitializeEnvironment()
            bProjectionOK = EnvironmentSetup.InitializeEnvironment()

            If bOKToRun Then
                sMsg = StringDecoder.Decode(42845)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                ' The cluster builder receives the tolerance, an empty string, a decoded fixed
                ' argument, the polygon type (Convex by default) and the English procedure name.
                ' Unlike the S variant, there is no hole-removal flag here.
                PolyOut = KeyValueSelectors.CreateClusterPolygons(pDS, sOutFName, dTol, "", StringDecoder.Decode(790), sClusterPolygonType, ProcNameEngl)
                If Not PolyOut Is Nothing Then
                    PolyOut.ActiveLayer.Dispose()
                    PolyOut.Dataset.Dispose()

                    ' Success records the input and output names with the outcome text "True".
                    GeneralConstants.WriteTransactionLogEntry(ProcName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sMsg = StringDecoder.Decode(55914)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(ProcName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sMsg = StringDecoder.Decode(36796) & sMessage
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                    sMsg = StringDecoder.Decode(55933)
                    bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If
            Else
                ' A refused run logs its reason but writes no transaction entry.
                sMsg = StringDecoder.Decode(36796) & sMessage
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
                sMsg = StringDecoder.Decode(55933)
                bSuccess = GeneralConstants.WriteToLogFile(sMsg, "", False)
                Return 1
            End If


        Catch ex As Exception
            ' Any exception, including one inside the cluster builder, becomes status 1 after
            ' logging.
            Dim sMsg As String = ex.Message & NativeMethods.GetLastErrorMessage()
            bSuccess = GeneralConstants.WriteToLogFile(sMsg, ProcName, True)
            Return 1
        Finally
            ' Releases the input handle on every exit path.
            ReleaseDataset(pDS)
        End Try

    End Function


End Class
End Namespace
