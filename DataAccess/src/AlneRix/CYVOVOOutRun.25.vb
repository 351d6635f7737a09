Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

    ''' <summary>
    ''' The name a caller gives its run for the log (CreateCenterlinesWizard sets it); the entry
    ''' points keep naming their own logs.
    ''' </summary>
    Public Property LogFileName As String

    ''' <summary>
    ''' Cleans a point layer: a point within the layer's default fuzzy tolerance of a point kept
    ''' before it is dropped (see KeyValueSelectors.CleanPointFeatureClass). With sOutLinkName, each
    ''' dropped point is linked to the point it went to. Only point layers are taken. Returns 0 on
    ''' success and 1 on any refusal, failure or exception.
    ''' </summary>
    Public Function CleanPoints(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                Optional ByVal sOutLinkName As String = "") As Integer

        Dim sFuncName As String = "CleanPoints"
        Dim ds As DatasetHandle = Nothing

        Try
            ' Open input layer
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            If DatasetKind.GetDatasetType(ds) <> StringDecoder.Decode(324) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(58043) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            Return RunPointTool(sFuncName, sInDatasetName, sOutFName, {ds},
                Function()
                    ' A link name that cannot be used does not stop the run, as in ThinPoints.
                    If DatasetHandle.OutputExists(sOutLinkName) Then sOutLinkName = ""
                    Return KeyValueSelectors.CleanPointFeatureClass(ds, sOutFName, sOutLinkName, sFuncName)
                End Function)

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ReleaseDataset(ds)
        End Try

    End Function

    ''' <summary>
    ''' Groups the features' points by DBSCAN: points with at least iMinPoints points (themselves
    ''' included) within dTolerance are cores, and what cores reach forms a cluster. sOutType "Point"
    ''' writes every point with its CLUSTER_ID (0 for noise), anything else a polygon around each
    ''' cluster (see KeyValueSelectors.PointsDBScanClusters). Returns 0 on success and 1 on any
    ''' refusal, failure or exception.
    ''' </summary>
    Public Function ClusterPointsDBScan(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                        ByVal dTolerance As Double, ByVal iMinPoints As Integer,
                                        ByVal sOutType As String) As Integer

        Dim sFuncName As String = "ClusterPointsDBScan"
        Dim ds As DatasetHandle = Nothing

        Try
            ' Open input layer
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            Return RunPointTool(sFuncName, sInDatasetName, sOutFName, {ds},
                Function()
                    Return KeyValueSelectors.PointsDBScanClusters(ds, sOutFName, dTolerance, iMinPoints, sOutType)
                End Function)

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ReleaseDataset(ds)
        End Try

    End Function

    ''' <summary>
    ''' Spreads the points that share a location over dDistance around it: sMethod 91892 at random
    ''' places, any other method evenly on the circle (see KeyValueSelectors.DispersePointFeatures).
    ''' Only point layers are taken. Returns 0 on success and 1 on any refusal, failure or
    ''' exception.
    ''' </summary>
    Public Function DispersePoints(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                   ByVal dDistance As Double, ByVal sMethod As String) As Integer

        Dim sFuncName As String = "DispersePoints"
        Dim ds As DatasetHandle = Nothing

        Try
            ' Open input layer
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            If DatasetKind.GetDatasetType(ds) <> StringDecoder.Decode(324) Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(58043) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            Return RunPointTool(sFuncName, sInDatasetName, sOutFName, {ds},
                Function()
                    Return KeyValueSelectors.DispersePointFeatures(ds, sOutFName, dDistance, sMethod)
                End Function)

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ReleaseDataset(ds)
        End Try

    End Function

    ''' <summary>
    ''' Gives each input point the angle and distance at which it lies from the nearest reference
    ''' point within dTolerance (see KeyValueSelectors.PointsAngleAndPositionFromReference), in the
    ''' input's spatial reference, or the reference's without bKeepSourceSref. Returns 0 on success
    ''' and 1 on any refusal, failure or exception.
    ''' </summary>
    Public Function PointsAngleAndPosition(ByVal sInDatasetName As String, ByVal sReferenceDatasetName As String,
                                           ByVal sOutFName As String, ByVal dTolerance As Double,
                                           Optional ByVal bKeepSourceSref As Boolean = True) As Integer

        Dim sFuncName As String = "PointsAngleAndPosition"
        Dim ds As DatasetHandle = Nothing
        Dim dsRef As DatasetHandle = Nothing

        Try
            ' Open input layer
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            dsRef = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            If dsRef Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            Return RunPointTool(sFuncName, sInDatasetName, sOutFName, {ds, dsRef},
                Function()
                    Return KeyValueSelectors.PointsAngleAndPositionFromReference(ds, dsRef, sOutFName, dTolerance, bKeepSourceSref)
                End Function)

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ReleaseDataset(ds)
            ReleaseDataset(dsRef)
        End Try

    End Function

    ''' <summary>
    ''' Draws a rectangle at each point: dWidth along X and dLength along Y (or the values of
    ''' sWidthField and sLengthField when given), turned dAngle degrees counterclockwise (or by
    ''' sAngleField) about the point, which is its corner sLocation ("LB", "LT", "RT", "RB") or its
    ''' centre (see KeyValueSelectors.PointsToRectanglePolygons). Returns 0 on success and 1 on any
    ''' refusal, failure or exception.
    ''' </summary>
    Public Function PointsToRectangles(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sLocation As String,
                                       ByVal dWidth As Double, ByVal sWidthField As String,
                                       ByVal dLength As Double, ByVal sLengthField As String,
                                       ByVal dAngle As Double, ByVal sAngleField As String) As Integer

        Dim sFuncName As String = "PointsToRectangles"
        Dim ds As DatasetHandle = Nothing

        Try
            ' Open input layer
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            Return RunPointTool(sFuncName, sInDatasetName, sOutFName, {ds},
                Function()
                    Return KeyValueSelectors.PointsToRectanglePolygons(ds, sOutFName, sLocation, dWidth, sWidthField,
                                                                       dLength, sLengthField, dAngle, sAngleField)
                End Function)

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ReleaseDataset(ds)
        End Try

    End Function

    ''' <summary>
    ''' Draws a regular polygon of iSides sides around each point, its size dSize (or the value of
    ''' sSizeField) read as sSizeType says, turned dAngle degrees counterclockwise (or by
    ''' sAngleField) (see KeyValueSelectors.PointsToRegularPolygonFeatures). Returns 0 on success and
    ''' 1 on any refusal, failure or exception.
    ''' </summary>
    Public Function PointsToRegularPolygons(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                            ByVal iSides As Integer, ByVal sSizeType As String,
                                            ByVal dSize As Double, ByVal sSizeField As String,
                                            ByVal dAngle As Double, ByVal sAngleField As String) As Integer

        Dim sFuncName As String = "PointsToRegularPolygons"
        Dim ds As DatasetHandle = Nothing

        Try
            ' Open input layer
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            Return RunPointTool(sFuncName, sInDatasetName, sOutFName, {ds},
                Function()
                    Return KeyValueSelectors.PointsToRegularPolygonFeatures(ds, sOutFName, iSides, sSizeType, dSize, sSizeField,
                                                                            dAngle, sAngleField)
                End Function)

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ReleaseDataset(ds)
        End Try

    End Function

    ''' <summary>
    ''' Moves the input's points (every vertex of other geometries) onto the nearest place of the
    ''' reference features within dSnapTol: sSnapToWhat "v1" their nearest vertex, anything else
    ''' ("ve") their nearest vertex or edge point (see KeyValueSelectors.SnapPointFeatures). Returns
    ''' 0 on success and 1 on any refusal, failure or exception.
    ''' </summary>
    Public Function SnapPoints(ByVal sInDatasetName As String, ByVal sReferenceDatasetName As String,
                               ByVal sOutFName As String, ByVal dSnapTol As Double, ByVal sSnapToWhat As String,
                               Optional ByVal bSnapToZ As Boolean = False,
                               Optional ByVal bKeepSourceSref As Boolean = True) As Integer

        Dim sFuncName As String = "SnapPoints"
        Dim ds As DatasetHandle = Nothing
        Dim dsRef As DatasetHandle = Nothing

        Try
            ' Open input layer
            ds = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ds Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If
            dsRef = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            If dsRef Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sFuncName, False)
                Return 1
            End If

            Return RunPointTool(sFuncName, sInDatasetName, sOutFName, {ds, dsRef},
                Function()
                    Return KeyValueSelectors.SnapPointFeatures(ds, dsRef, sOutFName, dSnapTol, sSnapToWhat, bSnapToZ, bKeepSourceSref)
                End Function)

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sFuncName, True)
            Return 1
        Finally
            ReleaseDataset(ds)
            ReleaseDataset(dsRef)
        End Try

    End Function

    ''' <summary>
    ''' What the point tools of this file do once their inputs are open: the licence gate (a limited
    ''' licence refuses inputs of more than 100 features), the output-exists check, the environment, the
    ''' tool itself, closing its output and the log and run history. Returns 0 when the tool wrote its
    ''' output and 1 on any refusal or failure.
    ''' </summary>
    Private Function RunPointTool(ByVal sFuncName As String, ByVal sInDatasetName As String, ByVal sOutFName As String,
                                  ByVal inputs As DatasetHandle(), ByVal tool As Func(Of DatasetHandle)) As Integer
        Dim bContinue As Boolean
        Dim sMsg As String = String.Empty
        Dim bStop As Boolean
        Dim bLicenseWarned As Boolean
        Dim hOut As DatasetHandle

        ' Check run permissions
        LicenseChecker.RefreshLicense()
        If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) <> 10 Then
            bLicenseWarned = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
            sMsg = StringDecoder.Decode(55714)
            bContinue = False
        Else
            If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    ' On a limited licence more than 100 features is refused.
                    If inputs.Any(Function(h) h.ActiveLayer.GetFeatureCount(1) > 100) Then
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
        ' when running, check that the output layer doesn't exist
        If bContinue Then
            If DatasetHandle.OutputExists(sOutFName) Then
                sMsg = StringDecoder.Decode(55887)
                bContinue = False
            End If
        End If
        bStop = EnvironmentSetup.InitializeEnvironment()

        If bContinue Then
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFuncName, True)
            hOut = tool()
            If hOut IsNot Nothing Then
                ' close output layer
                hOut.ActiveLayer.Dispose()
                hOut.Dataset.Dispose()
                GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(True), "", "")
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFuncName, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script
                Return 0
            End If
            ' Failure in processing
            GeneralConstants.WriteTransactionLogEntry(sFuncName, sInDatasetName, sOutFName, CStr(False), "", "")
        End If
        GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sMsg, sFuncName, True)
        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False) ' send result in case run as nested script
        Return 1
    End Function

End Class

End Namespace
