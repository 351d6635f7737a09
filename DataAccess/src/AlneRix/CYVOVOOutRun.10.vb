Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

    ''' <summary>
    ''' Scales the input into a new dataset named sOutFName. Returns 0 only when the engine produces
    ''' output; every other path, including a caught exception, returns 1.
    ''' </summary>
    Public Function ScaleShapes(sInDatasetName As String, sOutFName As String, dScaleFactorX As Double, dScaleFactorY As Double, Optional sReferenceDatasetName As String = "", Optional dOriginX As Double = 0.0, Optional dOriginY As Double = 0.0) As Integer

        Dim sProcName As String = "ScaleShapes"
        Dim ETInData As DatasetHandle = Nothing
        Dim ETRefData As DatasetHandle = Nothing

        Try
            '
            Dim bAllAvailable As Boolean
            ' Instantiate error handling
            Dim sErrMsg As String = String.Empty

            ' Open the input dataset
            ETInData = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' The input must open before anything else. Returning here skips the licence check and
            ' writes no metadata entry.
            If ETInData Is Nothing Then
                ' This message is passed False, unlike the processing messages further down.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' VB string comparison treats Nothing and "" as equal, so an omitted or empty
            ' reference name both leave ETRefData as Nothing.
            If sReferenceDatasetName = vbNullString Then
                ETRefData = Nothing
            Else
                ' A named reference that fails to open is not rejected here. It reaches the engine
                ' as Nothing, the same as no reference.
                ETRefData = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            End If

            ' Check the license
            LicenseChecker.RefreshLicense()

            ' The run is blocked unless this sum is exactly 10. Any other value reports the
            ' licence problem and leaves sErrMsg set for the final error message.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sErrMsg = StringDecoder.Decode(55714)
                bAllAvailable = False
            Else
                ' An invalid licence code still lets this tool run when the extension is present.
                ' No feature-count limit applies here, unlike the point and line builders further
                ' down.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    ' sErrMsg is set even when the run goes ahead. If the engine then returns
                    ' Nothing, this text is what gets appended to the error message.
                    sErrMsg = StringDecoder.Decode(55866)
                    If LicenseState.HasExtension Then
                        bAllAvailable = True
                    Else
                        bAllAvailable = False
                    End If
                Else
                    bAllAvailable = True
                End If
            End If

            ' Check if output file already exists
            If bAllAvailable Then
                ' The name check runs only after the licence passes, so a licence message in
                ' sErrMsg is never overwritten by the name-exists message.
                Dim sTmpName As String = sOutFName
                ' An output that already exists is refused rather than overwritten.
                If DatasetHandle.OutputExists(sTmpName) Then
                    sErrMsg = StringDecoder.Decode(55887)
                    bAllAvailable = False
                Else
                    bAllAvailable = True
                End If
            End If

            Dim bCheckOpenFile As Boolean = EnvironmentSetup.InitializeEnvironment()
            bCheckOpenFile = EnvironmentSetup.InitializeEnvironment()

            ' Proceed if we got a go from above
            If bAllAvailable Then

                ' Setup the Engine Processor and parameters
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sProcName, True)

                ' A Nothing result is the only failure signal from the engine. The origin values
                ' are passed exactly as given, including the 0.0 defaults.
                Dim klOutData As DatasetHandle = StateCopyModule.ScaleShapes(ETInData, sOutFName, dScaleFactorX, dScaleFactorY, ETRefData, dOriginX, dOriginY)

                ' Done with processing, check for success
                If klOutData IsNot Nothing Then ' check if last table was processed

                    ' Just making sure we're done with the spatialData
                    '   No need to close recordSets, it's closing spatialData
                    klOutData.ActiveLayer.Dispose()
                    ' The layer is disposed before its dataset because an OGR layer belongs to its
                    ' data source and cannot be used once the source is closed.
                    klOutData.Dataset.Dispose()

                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, True, "", "")

                    ' MESSAGE: Successfully processed
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sProcName, True)

                    ' Close dialogue and return to tool box
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    ' The metadata entry is written before the messages, so a successful run is
                    ' logged even if a message call later throws.
                    Return 0

                Else
                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, False, "", "")

                    ' MESSAGE: Error processing
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                    ' Close processing info and leave the dialogue box open
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    ' An engine failure is still logged, with the success flag False.
                    Return 1
                End If

            Else

                ' MESSAGE: Error processing
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                ' Close processing info and leave the dialogue box open
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                ' A licence or name refusal writes no metadata entry. Only runs that reached the
                ' engine are logged.
                Return 1

            End If

        Catch ex As Exception
            ' MESSAGE: Error processing
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sProcName, True)
            ' An exception anywhere in the body is reported by its message alone and returns 1
            ' without a metadata entry.
            Return 1
        Finally
            ReleaseDataset(ETInData)
            ReleaseDataset(ETRefData)
        End Try
    End Function

    ''' <summary>
    ''' Same flow and return codes as ScaleShapes, with one rotation angle in place of the two scale
    ''' factors.
    ''' </summary>
    Public Function RotateShapes(sInDatasetName As String, sOutFName As String, dRotationAngle As Double, Optional sReferenceDatasetName As String = "", Optional dOriginX As Double = 0.0, Optional dOriginY As Double = 0.0) As Integer

        Dim sProcName As String = "RotateShapes"
        Dim ETInData As DatasetHandle = Nothing
        Dim ETRefData As DatasetHandle = Nothing

        Try
            '
            Dim bAllAvailable As Boolean
            ' Instantiate error handling
            Dim sErrMsg As String = String.Empty

            ' Open the input dataset
            ETInData = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ETInData Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' Nothing and "" compare equal here, so both give a Nothing reference dataset.
            If sReferenceDatasetName = vbNullString Then
                ETRefData = Nothing
            Else
                ETRefData = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            End If

            ' Check the license
            LicenseChecker.RefreshLicense()

            ' The run is refused unless this sum is exactly 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sErrMsg = StringDecoder.Decode(55714)
                bAllAvailable = False
            Else
                ' An invalid code with the extension present still runs, with no limit on feature
                ' count.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sErrMsg = StringDecoder.Decode(55866)
                    If LicenseState.HasExtension Then
                        bAllAvailable = True
                    Else
                        bAllAvailable = False
                    End If
                Else
                    bAllAvailable = True
                End If
            End If

            ' Check if output file already exists
            If bAllAvailable Then
                Dim sTmpName As String = sOutFName
                ' This check is reached only when the licence allowed the run.
                If DatasetHandle.OutputExists(sTmpName) Then
                    sErrMsg = StringDecoder.Decode(55887)
                    bAllAvailable = False
                Else
                    bAllAvailable = True
                End If
            End If

            Dim bCheckOpenFile As Boolean = EnvironmentSetup.InitializeEnvironment()
            bCheckOpenFile = EnvironmentSetup.InitializeEnvironment()

            ' Proceed if we got a go from above
            If bAllAvailable Then

                ' Setup the Engine Processor and parameters
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sProcName, True)

                ' A Nothing result means failure, and sErrMsg may still hold the licence text set
                ' above.
                Dim klOutData As DatasetHandle = StateCopyModule.RotateShapes(ETInData, sOutFName, dRotationAngle, ETRefData, dOriginX, dOriginY)

                ' Done with processing, check for success
                If klOutData IsNot Nothing Then ' check if last table was processed

                    ' Just making sure we're done with the spatialData
                    '   No need to close recordSets, it's closing spatialData
                    klOutData.ActiveLayer.Dispose()
                    ' The layer is disposed first, then the dataset that owns it.
                    klOutData.Dataset.Dispose()

                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, True, "", "")

                    ' MESSAGE: Successfully processed
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sProcName, True)

                    ' Close dialogue and return to tool box
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    ' This is the only path that returns 0.
                    Return 0

                Else
                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, False, "", "")

                    ' MESSAGE: Error processing
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                    ' Close processing info and leave the dialogue box open
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If

            Else

                ' MESSAGE: Error processing
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                ' Close processing info and leave the dialogue box open
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                Return 1

            End If

        Catch ex As Exception
            ' MESSAGE: Error processing
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sProcName, True)
            Return 1
        Finally
            ReleaseDataset(ETInData)
            ReleaseDataset(ETRefData)
        End Try
    End Function

    ''' <summary>
    ''' Sorts features into a new dataset. sortFields is parsed against the input's own fields, so
    ''' names absent from the input may leave nothing to sort by.
    ''' </summary>
    Public Function SortShapes(sInDatasetName As String, sOutFName As String, sortFields As String) As Integer

        Dim sProcName As String = "SortShapes"
        ' This field name is handed to the engine with the sort fields. Changing it changes the
        ' field the engine is given for the sorted output.
        Dim sSortShapesID As String = "ETG_OBJECTID_SORTED"
        '
        Dim bAllAvailable As Boolean
        ' Instantiate error handling
        Dim sErrMsg As String = String.Empty
        Dim ETInData As DatasetHandle = Nothing

        Try

            ' Open the input dataset
            ETInData = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ETInData Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' fail if we have a table
            If DatasetKind.sDatasetType(ETInData) = "table" Then
                ' Only the "table" type is rejected here. Every other dataset type goes on to the
                ' licence check.
                GeneralConstants.WriteToLogFile("Sort Shapes tool only works with Shapes. The input has to be a feature class instead of a table." & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' Check the license
            LicenseChecker.RefreshLicense()

            ' The run is blocked unless this sum is exactly 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sErrMsg = StringDecoder.Decode(55714)
                bAllAvailable = False
            Else
                ' As in ScaleShapes, an invalid code with the extension present runs with no
                ' feature limit.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sErrMsg = StringDecoder.Decode(55866)
                    If LicenseState.HasExtension Then
                        bAllAvailable = True
                    Else
                        bAllAvailable = False
                    End If
                Else
                    bAllAvailable = True
                End If
            End If

            ' Check if output file already exists
            If bAllAvailable Then
                Dim sTmpName As String = sOutFName
                ' This is skipped when the licence already failed, so the licence message
                ' survives.
                If DatasetHandle.OutputExists(sTmpName) Then
                    sErrMsg = StringDecoder.Decode(55887)
                    bAllAvailable = False
                Else
                    bAllAvailable = True
                End If
            End If

            Dim bCheckOpenFile As Boolean = EnvironmentSetup.InitializeEnvironment()
            bCheckOpenFile = EnvironmentSetup.InitializeEnvironment()

            ' Proceed if we got a go from above
            If bAllAvailable Then

                ' Setup the Engine Processor and parameters
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sProcName, True)

                ' The sort fields are parsed only after the licence and name checks pass. A bad
                ' field list therefore costs nothing when the run was going to be refused anyway.
                Dim sortfiels As Dictionary(Of String, String) = UpdateRuleParser.FieldsListToDictionary(ETInData, sortFields, StringDecoder.Decode(5708))

                ' A Nothing dictionary and an empty one end the same way, with the same message
                ' and a return of 1. Both happen before the engine runs, so no output and no
                ' metadata entry are made.
                If sortfiels Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(62440) & NativeMethods.GetNewLine(), sProcName, False)
                    Return 1
                End If

                If sortfiels.Count = 0 Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(62440) & NativeMethods.GetNewLine(), sProcName, False)
                    Return 1
                End If

                ' sSortShapesID is passed with the parsed fields. A Nothing result is the only
                ' failure signal.
                Dim klOutData As DatasetHandle = StateCopyModule.SortShapes(ETInData, sOutFName, sortfiels, sSortShapesID)

                ' Done with processing, check for success
                If klOutData IsNot Nothing Then ' check if last table was processed

                    ' Just making sure we're done with the spatialData
                    '   No need to close recordSets, it's closing spatialData
                    klOutData.ActiveLayer.Dispose()
                    ' The layer is disposed before the dataset that owns it.
                    klOutData.Dataset.Dispose()

                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, True, "", "")

                    ' MESSAGE: Successfully processed
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sProcName, True)

                    ' Close dialogue and return to tool box
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    ' Only an engine result that is not Nothing reaches this 0.
                    Return 0

                Else
                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, False, "", "")

                    ' MESSAGE: Error processing
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                    ' Close processing info and leave the dialogue box open
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If

            Else

                ' MESSAGE: Error processing
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                ' Close processing info and leave the dialogue box open
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                Return 1

            End If

        Catch ex As Exception
            ' MESSAGE: Error processing
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sProcName, True)
            Return 1
        Finally
            ReleaseDataset(ETInData)
        End Try
    End Function

    ''' <summary>
    ''' Derives distances and directions from line features. Precision defaults to 2 for both linear
    ''' and angular output.
    ''' </summary>
    Public Function CogoInverse(sInDatasetName As String, sOutFName As String, bCoords As Boolean, bZattrib As Boolean, sDirType As String, sDirUnits As String, Optional iLinearPrecision As Integer = 2, Optional iAngularPrecision As Integer = 2) As Integer

        Dim sProcName As String = "CogoInverse"
        '
        Dim bAllAvailable As Boolean
        ' Instantiate error handling
        Dim sErrMsg As String = String.Empty
        Dim ETInData As DatasetHandle = Nothing

        Try

            ' Open the input dataset
            ETInData = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ETInData Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' fail if we don't have lines
            If Not (DatasetKind.sDatasetType(ETInData) = "line" Or DatasetKind.sDatasetType(ETInData) = "curve") Then
                ' The type check comes before the licence check, so a wrong type never reports a
                ' licence problem.
                GeneralConstants.WriteToLogFile("Cogo Inverse tool only works with Lines. The input has to be a line feature class instead of a table." & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' Check the license
            LicenseChecker.RefreshLicense()

            ' The run is blocked unless this sum is exactly 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sErrMsg = StringDecoder.Decode(55714)
                bAllAvailable = False
            Else
                ' An invalid code with the extension present runs with no feature limit.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sErrMsg = StringDecoder.Decode(55866)
                    If LicenseState.HasExtension Then
                        bAllAvailable = True
                    Else
                        bAllAvailable = False
                    End If
                Else
                    bAllAvailable = True
                End If
            End If

            ' Check if output file already exists
            If bAllAvailable Then
                Dim sTmpName As String = sOutFName
                ' This check is reached only when the licence allowed the run.
                If DatasetHandle.OutputExists(sTmpName) Then
                    sErrMsg = StringDecoder.Decode(55887)
                    bAllAvailable = False
                Else
                    bAllAvailable = True
                End If
            End If

            Dim bCheckOpenFile As Boolean = EnvironmentSetup.InitializeEnvironment()
            bCheckOpenFile = EnvironmentSetup.InitializeEnvironment()

            ' Proceed if we got a go from above
            If bAllAvailable Then

                ' Setup the Engine Processor and parameters
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sProcName, True)

                ' All formatting options are forwarded unchanged. Nothing here checks sDirType,
                ' sDirUnits or the precision values.
                Dim klOutData As DatasetHandle = GeometryTools.CogoInverse(ETInData, sOutFName, bCoords, bZattrib, sDirType, sDirUnits, iLinearPrecision, iAngularPrecision)

                ' Done with processing, check for success
                If klOutData IsNot Nothing Then ' check if last table was processed

                    ' Just making sure we're done with the spatialData
                    '   No need to close recordSets, it's closing spatialData
                    klOutData.ActiveLayer.Dispose()
                    ' The layer is disposed first, because OGR layers become unusable once their
                    ' data source closes.
                    klOutData.Dataset.Dispose()

                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, True, "", "")

                    ' MESSAGE: Successfully processed
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sProcName, True)

                    ' Close dialogue and return to tool box
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 0

                Else
                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, False, "", "")

                    ' MESSAGE: Error processing
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                    ' Close processing info and leave the dialogue box open
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If

            Else
                ' MESSAGE: Error processing
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                ' Close processing info and leave the dialogue box open
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                Return 1
            End If

        Catch ex As Exception
            ' MESSAGE: Error processing
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sProcName, True)
            Return 1
        Finally
            ReleaseDataset(ETInData)
        End Try

    End Function

    ''' <summary>
    ''' Places points along each polyline at dAlong, on sSide, with an optional offset. Under a
    ''' restricted licence the input is capped at 100 features.
    ''' </summary>
    Public Function PointsAlongPolylines(sInDatasetName As String, sOutFName As String, dAlong As Double, sSide As String, Optional dOffset As Double = 0.0) As Integer

        Dim sProcName As String = "PointsAlongPolylines"
        '
        Dim bAllAvailable As Boolean
        ' Instantiate error handling
        Dim sErrMsg As String = String.Empty
        Dim ETInData As DatasetHandle = Nothing

        Try

            ' Open the input dataset
            ETInData = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ETInData Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' fail if we don't have lines
            If Not (DatasetKind.sDatasetType(ETInData) = "line") Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3205) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' Check the license
            LicenseChecker.RefreshLicense()

            ' The run is blocked unless this sum is exactly 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sErrMsg = StringDecoder.Decode(55714)
                bAllAvailable = False
            Else
                ' Without a valid code, the run needs both the extension and a small input.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Passing 1 forces OGR to count the features even when that needs a full
                        ' scan, so a large input can make this check slow.
                        Dim count As Long = ETInData.ActiveLayer.GetFeatureCount(1)
                        ' The limit is inclusive: 100 features run and 101 are refused.
                        If count > 100 Then
                            sErrMsg = StringDecoder.Decode(55755)
                            bAllAvailable = False
                        Else
                            bAllAvailable = True
                        End If
                    Else
                        ' Without the extension the run is refused whatever the feature count.
                        sErrMsg = StringDecoder.Decode(55866)
                        bAllAvailable = False
                    End If
                Else
                    bAllAvailable = True
                End If
            End If

            ' Check if output file already exists
            If bAllAvailable Then
                Dim sTmpName As String = sOutFName
                ' This check is reached only when the licence and the count allowed the run.
                If DatasetHandle.OutputExists(sTmpName) Then
                    sErrMsg = StringDecoder.Decode(55887)
                    bAllAvailable = False
                Else
                    bAllAvailable = True
                End If
            End If

            Dim bCheckOpenFile As Boolean = EnvironmentSetup.InitializeEnvironment()
            bCheckOpenFile = EnvironmentSetup.InitializeEnvironment()

            ' Proceed if we got a go from above
            If bAllAvailable Then

                ' Setup the Engine Processor and parameters
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sProcName, True)

                ' dOffset defaults to 0.0. The side and offset are forwarded without any check
                ' here.
                Dim klOutData As DatasetHandle = GeometryTools.PointsAlongPolylines(ETInData, sOutFName, dAlong, sSide, dOffset)

                ' Done with processing, check for success
                If klOutData IsNot Nothing Then ' check if last table was processed

                    ' Just making sure we're done with the spatialData
                    '   No need to close recordSets, it's closing spatialData
                    klOutData.ActiveLayer.Dispose()
                    ' The layer is disposed before the dataset that owns it.
                    klOutData.Dataset.Dispose()

                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, True, "", "")

                    ' MESSAGE: Successfully processed
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sProcName, True)

                    ' Close dialogue and return to tool box
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 0

                Else
                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, False, "", "")

                    ' MESSAGE: Error processing
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                    ' Close processing info and leave the dialogue box open
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If

            Else

                ' MESSAGE: Error processing
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                ' Close processing info and leave the dialogue box open
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                Return 1

            End If

        Catch ex As Exception
            ' MESSAGE: Error processing
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sProcName, True)
            Return 1
        Finally
            ReleaseDataset(ETInData)
        End Try

    End Function

    ''' <summary>
    ''' Builds lines at each station along the polylines. It follows the same licence rules as
    ''' PointsAlongPolylines, including the 100-feature cap.
    ''' </summary>
    Public Function CreateStationLines(sInDatasetName As String, sOutFName As String, dStationDistance As Double, sSide As String, sLengthFrom As String, Optional dLength As Double = 0.0) As Integer

        Dim sProcName As String = "CreateStationLines"
        '
        Dim bAllAvailable As Boolean
        ' Instantiate error handling
        Dim sErrMsg As String = String.Empty
        Dim ETInData As DatasetHandle = Nothing

        Try

            ' Open the input dataset
            ETInData = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ETInData Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' fail if we don't have lines
            If Not (DatasetKind.sDatasetType(ETInData) = "line") Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3205) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' Check the license
            LicenseChecker.RefreshLicense()

            ' The run is blocked unless this sum is exactly 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sErrMsg = StringDecoder.Decode(55714)
                bAllAvailable = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The count is forced, so it may scan the whole layer.
                        Dim count As Long = ETInData.ActiveLayer.GetFeatureCount(1)
                        ' A restricted run allows up to 100 features: 100 runs and 101 is refused
                        ' with its own message.
                        If count > 100 Then
                            sErrMsg = StringDecoder.Decode(55755)
                            bAllAvailable = False
                        Else
                            bAllAvailable = True
                        End If
                    Else
                        sErrMsg = StringDecoder.Decode(55866)
                        bAllAvailable = False
                    End If
                Else
                    bAllAvailable = True
                End If
            End If

            ' Check if output file already exists
            If bAllAvailable Then
                Dim sTmpName As String = sOutFName
                ' The name check is skipped once the licence or count has already refused the run.
                If DatasetHandle.OutputExists(sTmpName) Then
                    sErrMsg = StringDecoder.Decode(55887)
                    bAllAvailable = False
                Else
                    bAllAvailable = True
                End If
            End If

            Dim bCheckOpenFile As Boolean = EnvironmentSetup.InitializeEnvironment()
            bCheckOpenFile = EnvironmentSetup.InitializeEnvironment()

            ' Proceed if we got a go from above
            If bAllAvailable Then

                ' Setup the Engine Processor and parameters
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sProcName, True)

                ' dLength defaults to 0.0. The station distance, side and length source are
                ' forwarded unchecked.
                Dim klOutData As DatasetHandle = GeometryTools.CreateStationLines(ETInData, sOutFName, dStationDistance, sSide, sLengthFrom, dLength)

                ' Done with processing, check for success
                If klOutData IsNot Nothing Then ' check if last table was processed

                    ' Just making sure we're done with the spatialData
                    '   No need to close recordSets, it's closing spatialData
                    klOutData.ActiveLayer.Dispose()
                    ' The layer is disposed first, then its dataset.
                    klOutData.Dataset.Dispose()

                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, True, "", "")

                    ' MESSAGE: Successfully processed
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sProcName, True)

                    ' Close dialogue and return to tool box
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 0

                Else
                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, False, "", "")

                    ' MESSAGE: Error processing
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                    ' Close processing info and leave the dialogue box open
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If

            Else

                ' MESSAGE: Error processing
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                ' Close processing info and leave the dialogue box open
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                Return 1

            End If

        Catch ex As Exception
            ' MESSAGE: Error processing
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sProcName, True)
            Return 1
        Finally
            ReleaseDataset(ETInData)
        End Try

    End Function

    ''' <summary>
    ''' Builds pie segments from point features using the direction, distance and angle fields named
    ''' by the caller. The same 100-feature cap applies under a restricted licence.
    ''' </summary>
    Public Function PointsToPieSegments(sInDatasetName As String, sOutFName As String, sDirField As String, sDistField As String, sAngleField As String, sDirType As String, sDirUnits As String) As Integer

        Dim sProcName As String = "PointsToPieSegments"
        '
        Dim bAllAvailable As Boolean
        ' Instantiate error handling
        Dim sErrMsg As String = String.Empty
        Dim ETInData As DatasetHandle = Nothing

        Try

            ' Open the input dataset
            ETInData = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ETInData Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' fail if we don't have points
            If Not (DatasetKind.sDatasetType(ETInData) = "point") Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3411) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' Check the license
            LicenseChecker.RefreshLicense()

            ' The run is blocked unless this sum is exactly 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sErrMsg = StringDecoder.Decode(55714)
                bAllAvailable = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The forced count may need a full scan of the input layer.
                        Dim count As Long = ETInData.ActiveLayer.GetFeatureCount(1)
                        ' The limit is inclusive: 100 points run and 101 are refused.
                        If count > 100 Then
                            sErrMsg = StringDecoder.Decode(55755)
                            bAllAvailable = False
                        Else
                            bAllAvailable = True
                        End If
                    Else
                        sErrMsg = StringDecoder.Decode(55866)
                        bAllAvailable = False
                    End If
                Else
                    bAllAvailable = True
                End If
            End If

            ' Check if output file already exists
            If bAllAvailable Then
                Dim sTmpName As String = sOutFName
                ' This check is reached only when every earlier check passed.
                If DatasetHandle.OutputExists(sTmpName) Then
                    sErrMsg = StringDecoder.Decode(55887)
                    bAllAvailable = False
                Else
                    bAllAvailable = True
                End If
            End If

            Dim bCheckOpenFile As Boolean = EnvironmentSetup.InitializeEnvironment()
            bCheckOpenFile = EnvironmentSetup.InitializeEnvironment()

            ' Proceed if we got a go from above
            If bAllAvailable Then

                ' Setup the Engine Processor and parameters
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sProcName, True)

                ' The field names reach the engine as strings. Nothing here checks that they exist
                ' on the input.
                Dim klOutData As DatasetHandle = GeometryTools.PointsToPieSegments(ETInData, sOutFName, sDistField, sDirField, sAngleField, sDirType, sDirUnits)

                ' Done with processing, check for success
                If klOutData IsNot Nothing Then ' check if last table was processed

                    ' Just making sure we're done with the spatialData
                    '   No need to close recordSets, it's closing spatialData
                    klOutData.ActiveLayer.Dispose()
                    ' The layer is disposed before the dataset that owns it.
                    klOutData.Dataset.Dispose()

                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, True, "", "")

                    ' MESSAGE: Successfully processed
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sProcName, True)

                    ' Close dialogue and return to tool box
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 0

                Else
                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, False, "", "")

                    ' MESSAGE: Error processing
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                    ' Close processing info and leave the dialogue box open
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If

            Else

                ' MESSAGE: Error processing
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                ' Close processing info and leave the dialogue box open
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                Return 1

            End If

        Catch ex As Exception
            ' MESSAGE: Error processing
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sProcName, True)
            Return 1
        Finally
            ReleaseDataset(ETInData)
        End Try

    End Function

    ''' <summary>
    ''' Builds a line from each point using its direction and distance fields. It follows the same
    ''' type, licence and count rules as PointsToPieSegments.
    ''' </summary>
    Public Function LinesFromPointDirDist(sInDatasetName As String, sOutFName As String, sDirField As String, sDistField As String, sDirType As String, sDirUnits As String) As Integer

        Dim sProcName As String = "LinesFromPointDirDist"
        '
        Dim bAllAvailable As Boolean
        ' Instantiate error handling
        Dim sErrMsg As String = String.Empty
        Dim ETInData As DatasetHandle = Nothing

        Try

            ' Open the input dataset
            ETInData = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ETInData Is Nothing Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' fail if we don't have points
            If Not (DatasetKind.sDatasetType(ETInData) = "point") Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(3411) & NativeMethods.GetNewLine(), sProcName, False)
                Return 1
            End If

            ' Check the license
            LicenseChecker.RefreshLicense()

            ' The run is blocked unless this sum is exactly 10.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sErrMsg = StringDecoder.Decode(55714)
                bAllAvailable = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' The count is forced, so it can be slow on a large input.
                        Dim count As Long = ETInData.ActiveLayer.GetFeatureCount(1)
                        ' A restricted run allows up to 100 features: 100 run and 101 are refused.
                        If count > 100 Then
                            sErrMsg = StringDecoder.Decode(55755)
                            bAllAvailable = False
                        Else
                            bAllAvailable = True
                        End If
                    Else
                        sErrMsg = StringDecoder.Decode(55866)
                        bAllAvailable = False
                    End If
                Else
                    bAllAvailable = True
                End If
            End If

            ' Check if output file already exists
            If bAllAvailable Then
                Dim sTmpName As String = sOutFName
                ' This check is reached only when the licence and count allowed the run.
                If DatasetHandle.OutputExists(sTmpName) Then
                    sErrMsg = StringDecoder.Decode(55887)
                    bAllAvailable = False
                Else
                    bAllAvailable = True
                End If
            End If

            Dim bCheckOpenFile As Boolean = EnvironmentSetup.InitializeEnvironment()
            bCheckOpenFile = EnvironmentSetup.InitializeEnvironment()

            ' Proceed if we got a go from above
            If bAllAvailable Then

                ' Setup the Engine Processor and parameters
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sProcName, True)

                ' A Nothing result is the only failure signal. In that case sErrMsg is empty
                ' unless a licence message was set.
                Dim klOutData As DatasetHandle = GeometryTools.LinesFromPointDirDist(ETInData, sOutFName, sDistField, sDirField, sDirType, sDirUnits)

                ' Done with processing, check for success
                If klOutData IsNot Nothing Then ' check if last table was processed

                    ' Just making sure we're done with the spatialData
                    '   No need to close recordSets, it's closing spatialData
                    klOutData.ActiveLayer.Dispose()
                    ' The layer is disposed first, because it is owned by the dataset closed on
                    ' this line.
                    klOutData.Dataset.Dispose()

                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, True, "", "")

                    ' MESSAGE: Successfully processed
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sProcName, True)

                    ' Close dialogue and return to tool box
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 0

                Else
                    ' add the output file name to the list of A/O files
                    GeneralConstants.WriteTransactionLogEntry(sProcName, sInDatasetName, sOutFName, False, "", "")

                    ' MESSAGE: Error processing
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                    ' Close processing info and leave the dialogue box open
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                    Return 1
                End If

            Else

                ' MESSAGE: Error processing
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sErrMsg, sProcName, True)

                ' Close processing info and leave the dialogue box open
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)

                Return 1

            End If

        Catch ex As Exception
            ' MESSAGE: Error processing
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sProcName, True)
            ' A caught exception returns 1 with no metadata entry.
            Return 1
        Finally
            ReleaseDataset(ETInData)
        End Try

    End Function

End Class

End Namespace
