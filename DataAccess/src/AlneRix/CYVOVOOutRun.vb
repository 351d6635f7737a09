' Exposes a set of route tools as integer-returning entry points, where 0 means an output was
' created and 1 means any failure. Each public function opens its named inputs as DatasetHandle
' objects and checks their kind strings and option strings. It then runs the same license gate and
' an output-exists check before handing the open handles to a RouteToolFactory method. On success
' the returned handle's layer and dataset are disposed, and a transaction entry and completion
' messages are logged. The Finally block passes every input handle to ReleaseDataset, and the
' constructor may raise LicenseState.HasExtension, which the gate later reads.
Imports DataAccess

Namespace AlneRix
    Partial Public Class CYVOVOOutRun

#Region "CYVOVOOutRunCode"

        ''' <summary>
        ''' Two optional setup steps: with bInit left at True, TextResources.InitializeGlobals runs
        ''' first, and in every case sSource is encoded and compared with the code from
        ''' LookupTables.GetSourceCode to decide the extension flag.
        ''' </summary>
        Public Sub New(Optional ByVal bInit As Boolean = True, Optional ByVal sSource As String = "EE81EF21TE65OE85UH21")

            If bInit Then
                Call TextResources.InitializeGlobals()
            End If

            ' The flag is only raised here, never cleared, so a non-matching sSource leaves
            ' LicenseState.HasExtension at whatever value it already held rather than forcing it
            ' to False.
            If LookupTables.EncodeSource(sSource) = LookupTables.GetSourceCode() Then
                LicenseState.HasExtension = True
            End If

        End Sub

        ''' <summary>
        ''' Passes the open event table and the key, dissolve and from/to measure field names to
        ''' RouteToolFactory.ConcatenateEvents to write sOutFName. Returns 0 when the factory hands
        ''' back a handle, and 1 for a missing table, a failed license gate, an existing output, a
        ''' Nothing result or any exception.
        ''' </summary>
        Public Function ConcatenateRouteEvents(ByVal sEventTableName As String, ByVal sOutFName As String, ByVal sEventKeyFieldName As String, ByVal sDissolveFieldName As String, ByVal sFromMeasureField As String, ByVal sToMeasureField As String) As Integer

            Dim sMethodName As String = "ConcatenateRouteEvents" '<-- Name of this function
            Dim sLogfileName As String = Replace(sMethodName, " ", "_") '<-- Name of logfile
            Dim sSupplimentaryMessage As String = "supplimentary_message"

            Dim bValid As Boolean
            Dim bWriteMessageToLogOnly As Boolean = False
            Dim bCleanupAndExitFunctionNow As Boolean = False
            ' Declared outside Try so the Finally block can pass it to ReleaseDataset; it stays
            ' Nothing if the table cannot be opened.
            Dim pEventTable As DatasetHandle = Nothing

            Try

                Dim sErrMsg As String = String.Empty

                ' The table is opened by name with an empty second argument. A Nothing result
                ' returns 1 after a single log line, before the license is touched, so this path
                ' writes no transaction entry and no end line.
                pEventTable = DatasetHandle.OpenDataset(sEventTableName, "")
                If pEventTable Is Nothing Then
                    Dim sMsg As String = "missing_in_route_dataset" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                ' The refresh comes after the input has opened and just before the gate reads
                ' license state, so a missing table is reported without any license work.
                Call LicenseChecker.RefreshLicense()

                Dim lRecordCount As Long
                Dim bVersionLevel As Boolean
                ' License gate: the weighted sum of three CountBuffer values must be exactly 10,
                ' and any other total reports a problem under the "CONCATENATE" key and marks the
                ' run invalid. When the sum matches, a full license passes outright. Otherwise the
                ' extension flag allows small inputs, and without the flag the script-specific
                ' message is used.
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bVersionLevel = LicenseChecker.ReportLicenseProblem("CONCATENATE")
                    sErrMsg = "checkout_gdb_feat_limit"
                    bValid = False
                Else
                    If LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False Then
                        If LicenseState.HasExtension = True Then
                            ' Only the event table's active layer is counted. Example: 100
                            ' features passes, while 101 fails with the feature-limit key.
                            lRecordCount = pEventTable.ActiveLayer.GetFeatureCount(1)
                            If lRecordCount > 100 Then
                                sErrMsg = "checkout_gdb_feat_limit"
                                bValid = False
                            Else
                                bValid = True
                            End If
                        Else
                            sErrMsg = "checkout_gdb_feat_limit_script"
                            bValid = False
                        End If
                    Else
                        bValid = True
                    End If
                End If

                ' The output check runs only after the gate passed, so when both would fail
                ' sErrMsg keeps the license key. An existing sOutFName refuses the run instead of
                ' reaching the factory.
                If bValid Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrMsg = "concatenated_route_event_layer_name_warning"
                        bValid = False
                    Else
                        bValid = True
                    End If
                End If

                Dim bCanEdit As Boolean
                ' Environment setup happens after validation and before the execution branch, so
                ' it runs on valid and invalid runs alike.
                bCanEdit = EnvironmentSetup.InitializeEnvironment()
                bCanEdit = EnvironmentSetup.InitializeEnvironment()

                'PERFORM THE EXECUTION
                If bValid Then 'Only go into the main part of the function if it is valid to do so.
                    GeneralConstants.WriteToLogFile("prohibited_create_concatenated_routes", sMethodName, True)

                    ' The factory returns a handle for the new output or Nothing. Its argument
                    ' order differs from this method's parameters: the measure fields come before
                    ' the dissolve field, which goes last.
                    Dim oOutputFeatureClass As DatasetHandle = RouteToolFactory.ConcatenateEvents(pEventTable, sOutFName, sEventKeyFieldName, sFromMeasureField, sToMeasureField, sDissolveFieldName)

                    'Write the result to the log
                    If oOutputFeatureClass Is Nothing Then
                        ' CStr(False) yields the status text "False". sErrMsg is still empty here
                        ' because every branch that sets it also clears bValid, so the failure
                        ' line reads just "tool_execution_failed".
                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sEventTableName, sOutFName, CStr(False), "", "")

                        'Write some information about the failure to the log.
                        GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 1

                    Else
                        ' Disposes the returned layer and then its dataset, so nothing from the
                        ' new output is kept open. The caller receives only the status code, not
                        ' the handle.
                        oOutputFeatureClass.ActiveLayer.Dispose()
                        oOutputFeatureClass.Dataset.Dispose()

                        ' The success entry mirrors the failure entry with "True" and is written
                        ' after disposal.
                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sEventTableName, sOutFName, CStr(True), "", "")

                        Dim sMsg As String = "action_was_completed_successfully"
                        GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 0

                    End If
                End If

                ' Reached only when bValid is False after the gate or the output check. sErrMsg is
                ' appended with no separator; for example, "tool_execution_failed" followed by
                ' "checkout_gdb_feat_limit" gives one run-together key.
                GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)
                GeneralConstants.WriteToLogFile("log_end_line", "", False)
                Return 1

            Catch ex As Exception
                ' Any exception inside Try, whether from opening, license calls or the factory, is
                ' logged by its message alone and becomes 1, with no transaction entry or end
                ' line.
                Dim sMsg As String = ex.Message & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)
                Return 1

            Finally
                ' Runs after every Return above, including the early ones, so ReleaseDataset may
                ' receive Nothing when the table was never opened.
                ReleaseDataset(pEventTable)
            End Try

        End Function

        ''' <summary>
        ''' Follows the same validation and logging sequence as ConcatenateRouteEvents, but hands
        ''' the open event table to RouteToolFactory.DissolveEvents. The gate reports under the same
        ''' "CONCATENATE" key and caps the event table at 100 features. Result codes match: 0 for a
        ''' created output, 1 for every failure.
        ''' </summary>
        Public Function DissolveRouteEvents(ByVal sEventTableName As String, ByVal sOutFName As String, ByVal sEventKeyFieldName As String, ByVal sDissolveFieldName As String, ByVal sFromMeasureField As String, ByVal sToMeasureField As String) As Integer

            Dim sMethodName As String = "DissolveRouteEvents" '<-- Name of this function
            Dim sLogfileName As String = Replace(sMethodName, " ", "_") '<-- Name of logfile
            Dim sSupplimentaryMessage As String = "supplimentary_message"

            Dim bValid As Boolean
            Dim bWriteMessageToLogOnly As Boolean = False
            Dim bCleanupAndExitFunctionNow As Boolean = False
            Dim pEventTable As DatasetHandle = Nothing

            Try

                Dim sErrMsg As String = String.Empty

                ' A missing table returns 1 before the license is refreshed.
                pEventTable = DatasetHandle.OpenDataset(sEventTableName, "")
                If pEventTable Is Nothing Then
                    Dim sMsg As String = "missing_in_route_dataset" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                Call LicenseChecker.RefreshLicense()

                Dim lRecordCount As Long
                Dim bVersionLevel As Boolean
                ' The gate runs in the same order as in ConcatenateRouteEvents: the sum check,
                ' then the full license, then the extension flag with the event-table cap.
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bVersionLevel = LicenseChecker.ReportLicenseProblem("CONCATENATE")
                    sErrMsg = "checkout_gdb_feat_limit"
                    bValid = False
                Else
                    If LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False Then
                        If LicenseState.HasExtension = True Then
                            lRecordCount = pEventTable.ActiveLayer.GetFeatureCount(1)
                            If lRecordCount > 100 Then
                                sErrMsg = "checkout_gdb_feat_limit"
                                bValid = False
                            Else
                                bValid = True
                            End If
                        Else
                            sErrMsg = "checkout_gdb_feat_limit_script"
                            bValid = False
                        End If
                    Else
                        bValid = True
                    End If
                End If

                If bValid Then
                    ' An existing sOutFName blocks the run with the same warning key the
                    ' concatenate method uses.
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrMsg = "concatenated_route_event_layer_name_warning"
                        bValid = False
                    Else
                        bValid = True
                    End If
                End If

                Dim bCanEdit As Boolean
                bCanEdit = EnvironmentSetup.InitializeEnvironment()
                bCanEdit = EnvironmentSetup.InitializeEnvironment()

                'PERFORM THE EXECUTION
                If bValid Then 'Only go into the main part of the function if it is valid to do so.
                    GeneralConstants.WriteToLogFile("prohibited_create_concatenated_routes", sMethodName, True)

                    ' The field arguments are reordered as in ConcatenateRouteEvents, with
                    ' sDissolveFieldName passed last.
                    Dim oOutputFeatureClass As DatasetHandle = RouteToolFactory.DissolveEvents(pEventTable, sOutFName, sEventKeyFieldName, sFromMeasureField, sToMeasureField, sDissolveFieldName)

                    'Write the result to the log
                    If oOutputFeatureClass Is Nothing Then
                        ' sErrMsg is empty on this path, so the logged failure text carries no
                        ' reason key.
                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sEventTableName, sOutFName, CStr(False), "", "")

                        'Write some information about the failure to the log.
                        GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 1

                    Else
                        ' The layer is disposed before the dataset, the same order every method
                        ' here uses.
                        oOutputFeatureClass.ActiveLayer.Dispose()
                        oOutputFeatureClass.Dataset.Dispose()

                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sEventTableName, sOutFName, CStr(True), "", "")

                        Dim sMsg As String = "action_was_completed_successfully"
                        GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 0

                    End If

                End If

                ' Fall-through for an invalid run; sErrMsg names the check that failed.
                GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)
                GeneralConstants.WriteToLogFile("log_end_line", "", False)
                Return 1

            Catch ex As Exception
                ' Exceptions become return code 1 after their message is logged.
                Dim sMsg As String = ex.Message & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)
                Return 1

            Finally
                ' Releases the event table whether or not it opened.
                ReleaseDataset(pEventTable)
            End Try

        End Function

        ''' <summary>
        ''' Passes an "etg_eline" route dataset, an event table and the field names to
        ''' RouteToolFactory.ReconstructEventsFromRouteEvents, after requiring sEventType to be
        ''' point or polyline. sToMeasureField defaults to an empty string and is forwarded as
        ''' given, whatever the event type. Returns 0 on a created output and 1 otherwise.
        ''' </summary>
        Public Function FeaturesFromRouteEvents(ByVal sInRouteDatasetName As String, ByVal sEventTableName As String, ByVal sOutFName As String, ByVal sRouteKeyFieldName As String, ByVal sEventType As String, ByVal sEventKeyFieldName As String, ByVal sFromMeasureField As String, Optional ByVal sToMeasureField As String = "") As Integer

            Dim sMethodName As String = "FeaturesFromRouteEvents" '<-- Name of this function
            Dim sLogfileName As String = Replace(sMethodName, " ", "_") '<-- Name of logfile
            Dim sSupplimentaryMessage As String = "supplimentary_message"

            Dim bValid As Boolean
            Dim bWriteMessageToLogOnly As Boolean = False
            Dim bCleanupAndExitFunctionNow As Boolean = False
            ' Both handles start as Nothing so the Finally block can release whichever ones were
            ' opened.
            Dim pInRouteDataset As DatasetHandle = Nothing
            Dim pEventTable As DatasetHandle = Nothing

            Try

                Dim sErrMsg As String = String.Empty

                ' The route dataset is opened and type-checked before the event table, so a bad
                ' route input returns 1 without opening the table at all.
                pInRouteDataset = DatasetHandle.OpenDataset(sInRouteDatasetName, "")
                If pInRouteDataset Is Nothing Then
                    Dim sTempVar As String = "missing_in_route_dataset" & NativeMethods.GetNewLine()
                    Call GeneralConstants.WriteToLogFile(sTempVar, sMethodName, False)
                    Return 1
                End If

                ' The route's kind string must match "etg_eline" exactly, and this comparison is
                ' case-sensitive, unlike the event type check below.
                If DatasetKind.GetDatasetTypeString(pInRouteDataset) <> "etg_eline" Then
                    Dim sTempVar2 As String = "no_line_route_dataset" & NativeMethods.GetNewLine()
                    Call GeneralConstants.WriteToLogFile(sTempVar2, sMethodName, False)
                    Return 1
                End If

                pEventTable = DatasetHandle.OpenDataset(sEventTableName, "")
                If pEventTable Is Nothing Then
                    ' A missing event table reuses the route-dataset message key.
                    Dim sMsg As String = "missing_in_route_dataset" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If
                ' The comparison is case-insensitive: "Point", "POLYLINE" and "polyline" all pass
                ' through the empty branches, while any other text, including an empty string,
                ' logs and returns 1. A Nothing sEventType makes ToUpper throw, and the Catch
                ' turns that into 1.
                If sEventType.ToUpper = "point".ToUpper Then
                ElseIf sEventType.ToUpper = "polyline".ToUpper Then
                Else
                    Dim sMsg As String = "id_event_type_string" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                Call LicenseChecker.RefreshLicense()

                Dim lRecordCount As Long
                Dim bVersionLevel As Boolean
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bVersionLevel = LicenseChecker.ReportLicenseProblem("CONCATENATE")
                    sErrMsg = "checkout_gdb_feat_limit"
                    bValid = False
                Else
                    If LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False Then
                        If LicenseState.HasExtension = True Then
                            ' Only the route dataset's features count toward the 100-feature cap;
                            ' the event table is not measured.
                            lRecordCount = pInRouteDataset.ActiveLayer.GetFeatureCount(1)
                            If lRecordCount > 100 Then
                                sErrMsg = "checkout_gdb_feat_limit"
                                bValid = False
                            Else
                                bValid = True
                            End If
                        Else
                            sErrMsg = "checkout_gdb_feat_limit_script"
                            bValid = False
                        End If
                    Else
                        bValid = True
                    End If
                End If

                If bValid Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrMsg = "concatenated_route_event_layer_name_warning"
                        bValid = False
                    Else
                        bValid = True
                    End If
                End If

                Dim bCanEdit As Boolean
                bCanEdit = EnvironmentSetup.InitializeEnvironment()
                bCanEdit = EnvironmentSetup.InitializeEnvironment()

                'PERFORM THE EXECUTION
                If bValid Then 'Only go into the main part of the function if it is valid to do so.
                    GeneralConstants.WriteToLogFile("prohibited_create_concatenated_routes", sMethodName, True)

                    ' sEventType is forwarded unchanged, in whatever case the caller used, because
                    ' the check above only compared upper-cased copies.
                    Dim oOutputTable As DatasetHandle = RouteToolFactory.ReconstructEventsFromRouteEvents(pInRouteDataset, pEventTable, sOutFName, sRouteKeyFieldName, sEventType, sEventKeyFieldName, sFromMeasureField, sToMeasureField)

                    'Write the result to the log
                    If oOutputTable Is Nothing Then
                        ' The entry records the event table as input and sOutFName as output; the
                        ' route dataset name is not written to it.
                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sEventTableName, sOutFName, CStr(False), "", "")

                        'Write some information about the failure to the log.
                        GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 1

                    Else
                        oOutputTable.ActiveLayer.Dispose()
                        oOutputTable.Dataset.Dispose()

                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sEventTableName, sOutFName, CStr(True), "", "")

                        Dim sMsg As String = "action_was_completed_successfully"
                        GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 0

                    End If

                End If

                ' Fall-through when the gate or the output check failed.
                GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)
                GeneralConstants.WriteToLogFile("log_end_line", "", False)
                Return 1

            Catch ex As Exception
                Dim sMsg As String = ex.Message & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)
                Return 1

            Finally
                ' Releases both inputs; either may still be Nothing after an early return.
                ReleaseDataset(pInRouteDataset)
                ReleaseDataset(pEventTable)
            End Try

        End Function

        ''' <summary>
        ''' Picks a RouteToolFactory call from the input's kind string: "point", "etg_eline" or
        ''' "polygon". dSearchTol is passed for points, narrowed to Single, and for lines as a
        ''' Double, and is not passed for polygons. bTable, bAttributes, the log file name and the
        ''' supplementary message key are forwarded unchanged.
        ''' </summary>
        Public Function LocateFeaturesAlongRoutes(ByVal sInDatasetName As String, ByVal sRouteDatasetName As String, ByVal sOutFName As String, ByVal sRouteIDField As String, ByVal dSearchTol As Double, Optional ByVal bTable As Boolean = False, Optional ByVal bAttributes As Boolean = True) As Integer

            Dim sMethodName As String = "LocateFeaturesAlongRoutes" '<-- Name of this function
            ' Spaces become underscores; this name has none, so the value equals
            ' "LocateFeaturesAlongRoutes", and here it is passed on to the factory.
            Dim sLogfileName As String = Replace(sMethodName, " ", "_") '<-- Name of logfile
            Dim sSupplimentaryMessage As String = "supplimentary_message"
            Dim pInDataset As DatasetHandle = Nothing
            Dim pRouteDataset As DatasetHandle = Nothing

            Try

                Dim bValid As Boolean
                Dim sErrMsg As String = String.Empty

                ' The input is opened first and only its presence is checked now; its kind is read
                ' later, and an unsupported kind is rejected only after the gate and output
                ' checks.
                pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
                If pInDataset Is Nothing Then
                    Dim sMsg As String = "missing_d1_copy" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                pRouteDataset = DatasetHandle.OpenDataset(sRouteDatasetName, "")

                If pRouteDataset Is Nothing Then
                    Dim sMsg As String = "missing_d2_copy" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                ' The kind string is read once here and reused for the dispatch after validation.
                Dim sInDatasetType As String = DatasetKind.GetDatasetTypeString(pInDataset)

                Call LicenseChecker.RefreshLicense()

                Dim lRecordCount_InTable As Long
                Dim lRecordCount_InRoutes As Long
                Dim bVersionLevel As Boolean
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then

                    bVersionLevel = LicenseChecker.ReportLicenseProblem("CONCATENATE")
                    sErrMsg = "checkout_gdb_feat_limit"
                    bValid = False

                Else
                    If LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False Then
                        If LicenseState.HasExtension = True Then
                            ' Both inputs are counted, and the run fails if either exceeds 100.
                            ' Example: 80 input features with 150 routes fail, while 100 with 100
                            ' pass.
                            lRecordCount_InTable = pInDataset.ActiveLayer.GetFeatureCount(1)
                            lRecordCount_InRoutes = pRouteDataset.ActiveLayer.GetFeatureCount(1)
                            If lRecordCount_InTable > 100 Or lRecordCount_InRoutes > 100 Then
                                sErrMsg = "checkout_gdb_feat_limit"
                                bValid = False
                            Else
                                bValid = True
                            End If
                        Else
                            sErrMsg = "checkout_gdb_feat_limit_script"
                            bValid = False
                        End If
                    Else
                        bValid = True
                    End If
                End If


                If bValid Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrMsg = "concatenated_route_event_layer_name_warning"
                        bValid = False
                    Else
                        bValid = True
                    End If
                End If

                Dim bCanEdit As Boolean
                bCanEdit = EnvironmentSetup.InitializeEnvironment()
                bCanEdit = EnvironmentSetup.InitializeEnvironment()

                'PERFORM THE EXECUTION
                If bValid Then 'Only execute if the output data feature class passed the qualification test
                    GeneralConstants.WriteToLogFile("prohibited_create_concatenated_routes", sMethodName, True)

                    Dim pLocatedEvents As DatasetHandle = Nothing
                    If sInDatasetType = "point" Then
                        ' CSng narrows the tolerance to Single for the point variant, so precision
                        ' beyond Single is lost; the line variant keeps the Double.
                        pLocatedEvents = RouteToolFactory.LocatePointsAlongRoutes(pInDataset, pRouteDataset, sOutFName, sRouteIDField, CSng(dSearchTol), bTable, bAttributes, sLogfileName, sSupplimentaryMessage)
                    ElseIf sInDatasetType = "etg_eline" Then
                        pLocatedEvents = RouteToolFactory.LocateLinesAlongRoutes(pInDataset, pRouteDataset, sOutFName, sRouteIDField, dSearchTol, bTable, bAttributes, sLogfileName, sSupplimentaryMessage)
                    ElseIf sInDatasetType = "polygon" Then
                        ' No tolerance is passed for polygons, so dSearchTol has no effect on this
                        ' path.
                        pLocatedEvents = RouteToolFactory.LocatePolyAlongRoutes(pInDataset, pRouteDataset, sOutFName, sRouteIDField, bTable, bAttributes, sLogfileName, sSupplimentaryMessage)

                    Else
                        ' An unsupported kind returns 1 after the start line has been logged, but
                        ' with no transaction entry or end line.
                        Dim sMsg As String = "missing_input_file" & NativeMethods.GetNewLine()
                        GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                        Return 1
                    End If

                    'Write the result to the log
                    If pLocatedEvents Is Nothing Then
                        ' The last argument carries the route dataset name, so the entry records
                        ' both inputs.
                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sInDatasetName, sOutFName, CStr(False), "", sRouteDatasetName)

                        'Write some information about the failure to the log.
                        GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 1

                    Else
                        ' Releases the located output's layer and dataset before logging success.
                        pLocatedEvents.ActiveLayer.Dispose()
                        pLocatedEvents.Dataset.Dispose()

                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sInDatasetName, sOutFName, CStr(True), "", sRouteDatasetName)

                        Dim sMsg As String = "action_was_completed_successfully"
                        GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 0

                    End If

                End If

                ' Reached when the gate or the output check cleared bValid.
                GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)
                GeneralConstants.WriteToLogFile("log_end_line", "", False)
                Return 1

            Catch ex As Exception
                ' Exceptions are logged by message and return 1.
                Dim sMsg As String = ex.Message & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)
                Return 1

            Finally
                ' Releases the input and route handles, either of which may be Nothing.
                ReleaseDataset(pInDataset)
                ReleaseDataset(pRouteDataset)
            End Try

        End Function

        ''' <summary>
        ''' Passes an "etg_eline" route dataset and a "point" calibration dataset to
        ''' RouteToolFactory.CalibrateRoute. sCalibrateMethod is mapped to a Boolean for the
        ''' factory. The M-field option and the extrapolate, interpolate and gap flags are forwarded
        ''' unchanged with their defaults.
        ''' </summary>
        Public Function CalibrateRoutes(ByVal sInRouteDatasetName As String, ByVal sCalibrationPointsDatasetName As String, ByVal sOutFName As String, ByVal sRouteKeyFieldName As String, ByVal sPointKeyFieldName As String, ByVal sCalibrateMethod As String, ByVal dSearchTol As Double, Optional ByVal bUseM As Boolean = False, Optional ByVal sMFieldName As String = "", Optional ByVal bExtrapolateBefore As Boolean = True, Optional ByVal bInterpolateBetween As Boolean = True, Optional ByVal bExtrapolateAfter As Boolean = True, Optional ByVal bIgnoreGaps As Boolean = True) As Integer

            Dim sMethodName As String = "CalibrateRoutes" '<-- Name of this function
            Dim sLogfileName As String = Replace(sMethodName, " ", "_") '<-- Name of logfile
            Dim sSupplimentaryMessage As String = "supplimentary_message"

            Dim bValid As Boolean
            Dim bWriteMessageToLogOnly As Boolean = False
            Dim bCleanupAndExitFunctionNow As Boolean = False
            Dim pInRouteDataset As DatasetHandle = Nothing
            Dim pCalibrationPointsDataset As DatasetHandle = Nothing

            Try

                Dim sErrMsg As String = String.Empty

                ' The routes are opened and type-checked before the calibration points are opened.
                pInRouteDataset = DatasetHandle.OpenDataset(sInRouteDatasetName, "")
                If pInRouteDataset Is Nothing Then
                    Dim sMsg As String = "missing_in_route_dataset" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If
                If DatasetKind.GetDatasetTypeString(pInRouteDataset) <> "etg_eline" Then
                    Dim sMsg As String = "no_line_route_dataset" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                pCalibrationPointsDataset = DatasetHandle.OpenDataset(sCalibrationPointsDatasetName, "")
                If pCalibrationPointsDataset Is Nothing Then
                    Dim sMsg As String = "missing_c2_copy" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                ' The calibration input must have the kind "point"; anything else returns 1 with
                ' the invalid-copy key before the license is refreshed.
                If DatasetKind.GetDatasetTypeString(pCalibrationPointsDataset) <> "point" Then
                    Dim sMsg As String = "invalid_c2_copy" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                ' The method string is matched case-insensitively: the interpolate key gives True,
                ' the maintain key gives False, and any other text returns 1, so the initial True
                ' is either confirmed or never used. A Nothing string throws in ToUpper and ends
                ' in the Catch.
                Dim oMeasureMethod As Boolean = True
                If sCalibrateMethod.ToUpper = "interpolate_event_positions_name".ToUpper Then
                    oMeasureMethod = True
                ElseIf sCalibrateMethod.ToUpper = "maintain_event_positions_name".ToUpper Then
                    oMeasureMethod = False
                Else
                    Dim sMsg As String = "unknown_calibrate_method" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                Call LicenseChecker.RefreshLicense()

                Dim lRecordCount_InTable As Long
                Dim lRecordCount_InRoutes As Long
                Dim bVersionLevel As Boolean
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bVersionLevel = LicenseChecker.ReportLicenseProblem("CONCATENATE")
                    sErrMsg = "checkout_gdb_feat_limit"
                    bValid = False
                Else
                    If LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False Then
                        If LicenseState.HasExtension = True Then
                            ' lRecordCount_InTable holds the route dataset's count and
                            ' lRecordCount_InRoutes the calibration points' count; either one
                            ' above 100 fails the gate.
                            lRecordCount_InTable = pInRouteDataset.ActiveLayer.GetFeatureCount(1)
                            lRecordCount_InRoutes = pCalibrationPointsDataset.ActiveLayer.GetFeatureCount(1)
                            If lRecordCount_InTable > 100 Or lRecordCount_InRoutes > 100 Then
                                sErrMsg = "checkout_gdb_feat_limit"
                                bValid = False
                            Else
                                bValid = True
                            End If
                        Else
                            sErrMsg = "checkout_gdb_feat_limit_script"
                            bValid = False
                        End If
                    Else
                        bValid = True
                    End If
                End If


                If bValid Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrMsg = "concatenated_route_event_layer_name_warning"
                        bValid = False
                    Else
                        bValid = True
                    End If
                End If

                Dim bCanEdit As Boolean
                bCanEdit = EnvironmentSetup.InitializeEnvironment()
                bCanEdit = EnvironmentSetup.InitializeEnvironment()

                'PERFORM THE EXECUTION
                If bValid Then 'Only execute if the output data feature class passed the qualification test
                    Call GeneralConstants.WriteToLogFile("prohibited_create_concatenated_routes", sMethodName, True)

                    ' Argument order: routes, points, output, both key fields, tolerance, M
                    ' options, the Boolean from sCalibrateMethod, then the four extrapolation and
                    ' gap flags.
                    Dim pCalibratedEvents As DatasetHandle = RouteToolFactory.CalibrateRoute(pInRouteDataset, pCalibrationPointsDataset, sOutFName, sRouteKeyFieldName, sPointKeyFieldName, dSearchTol, bUseM, sMFieldName, oMeasureMethod, bExtrapolateBefore, bInterpolateBetween, bExtrapolateAfter, bIgnoreGaps)

                    'Write the result to the log
                    If pCalibratedEvents Is Nothing Then
                        ' The calibration points dataset name fills the last slot of the entry.
                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sInRouteDatasetName, sOutFName, CStr(False), "", sCalibrationPointsDatasetName)

                        'Write some information about the failure to the log.
                        GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 1

                    Else
                        pCalibratedEvents.ActiveLayer.Dispose()
                        pCalibratedEvents.Dataset.Dispose()

                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sInRouteDatasetName, sOutFName, CStr(True), "", sCalibrationPointsDatasetName)

                        Dim sMsg As String = "action_was_completed_successfully"
                        GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 0

                    End If

                End If

                ' The fall-through failure text is built into a variable first and then logged.
                Dim sErrorText As String = "tool_execution_failed" & sErrMsg
                GeneralConstants.WriteToLogFile(sErrorText, sMethodName, True)
                GeneralConstants.WriteToLogFile("log_end_line", "", False)
                Return 1

            Catch ex As Exception
                Dim sMsg As String = ex.Message & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)
                Return 1

            Finally
                ' Releases both inputs; either may be Nothing after an early return.
                ReleaseDataset(pInRouteDataset)
                ReleaseDataset(pCalibrationPointsDataset)
            End Try

        End Function

        ''' <summary>
        ''' Builds routes from an "etg_eline" input by calling
        ''' RouteToolFactory.CreateRoutesFromCoordinates or CreateRoutesFromMeasures, chosen by the
        ''' exact, case-sensitive value of sMeasuresFrom. Defaults: coordinate priority "ll",
        ''' spatial gaps not ignored, and 1000 as the segment limit. Log lines and transaction
        ''' entries here carry "FeaturesFromRouteEvents", taken from sMethodName.
        ''' </summary>
        Public Function CreateRoutes(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sIDFieldName As String, ByVal sMeasuresFrom As String, Optional ByVal sMeasureField1 As String = "", Optional ByVal sMeasureField2 As String = "", Optional ByVal sCoordinatePriority As String = "ll", Optional ByVal bIgnoreSpatialGaps As Boolean = False, Optional ByVal iMaxSegments As Integer = 1000) As Integer

            Dim sMethodName As String = "FeaturesFromRouteEvents" '<-- Name of this function
            Dim sLogfileName As String = Replace(sMethodName, " ", "_") '<-- Name of logfile
            Dim sSupplimentaryMessage As String = "supplimentary_message"

            Dim bValid As Boolean
            Dim bWriteMessageToLogOnly As Boolean = False
            Dim bCleanupAndExitFunctionNow As Boolean = False
            Dim pInDataset As DatasetHandle = Nothing

            Try

                Dim sErrMsg As String = String.Empty

                ' A missing input returns 1 before any type or license check.
                pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
                If pInDataset Is Nothing Then
                    Dim sMsg As String = "missing_d1_copy" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                ' Only an input whose kind string is exactly "etg_eline" continues.
                If DatasetKind.GetDatasetTypeString(pInDataset) <> "etg_eline" Then
                    Dim sMsg As String = "no_line_route_dataset" & NativeMethods.GetNewLine()
                    GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                    Return 1
                End If

                Call LicenseChecker.RefreshLicense()

                Dim lRecordCount As Long
                Dim bVersionLevel As Boolean
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bVersionLevel = LicenseChecker.ReportLicenseProblem("CONCATENATE")
                    sErrMsg = "checkout_gdb_feat_limit"
                    bValid = False
                Else
                    If LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False Then
                        If LicenseState.HasExtension = True Then
                            ' Only the single input is counted against the 100-feature cap.
                            lRecordCount = pInDataset.ActiveLayer.GetFeatureCount(1)
                            If lRecordCount > 100 Then
                                sErrMsg = "checkout_gdb_feat_limit"
                                bValid = False
                            Else
                                bValid = True
                            End If
                        Else
                            sErrMsg = "checkout_gdb_feat_limit_script"
                            bValid = False
                        End If
                    Else
                        bValid = True
                    End If
                End If

                If bValid Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrMsg = "concatenated_route_event_layer_name_warning"
                        bValid = False
                    Else
                        bValid = True
                    End If
                End If

                Dim bCanEdit As Boolean
                bCanEdit = EnvironmentSetup.InitializeEnvironment()
                bCanEdit = EnvironmentSetup.InitializeEnvironment()

                'PERFORM THE EXECUTION
                If bValid Then 'Only execute if the output data feature class passed the qualification test
                    GeneralConstants.WriteToLogFile("prohibited_create_concatenated_routes", sMethodName, True)

                    Dim oECreateRoutes As DatasetHandle = Nothing

                    ' Both coordinate options make the same call and are not told apart.
                    ' sMeasureField1 and iMaxSegments are passed, but sMeasureField2 is not.
                    If sMeasuresFrom = "coordinates_and_attributes" Or sMeasuresFrom = "coordinates_only" Then
                        oECreateRoutes = RouteToolFactory.CreateRoutesFromCoordinates(pInDataset, sOutFName, sIDFieldName, sCoordinatePriority, bIgnoreSpatialGaps, sMeasureField1, iMaxSegments)
                    ElseIf sMeasuresFrom = "one_measure" Then
                        ' The measure-based path passes both measure fields but no coordinate
                        ' priority, gap flag or segment limit.
                        oECreateRoutes = RouteToolFactory.CreateRoutesFromMeasures(pInDataset, sOutFName, sIDFieldName, sMeasureField1, sMeasureField2)
                    Else
                        ' Any other value, including different casing such as "One_Measure", is
                        ' logged without the newline the other messages append. It then falls
                        ' through as Nothing, so the failure branch writes the False entry and the
                        ' end line.
                        Dim sMsg As String = "unknown_measures_from_origin"
                        GeneralConstants.WriteToLogFile(sMsg, sMethodName, False)
                        oECreateRoutes = Nothing
                    End If

                    If oECreateRoutes Is Nothing Then
                        ' Covers both a factory failure and an unknown sMeasuresFrom, and sErrMsg
                        ' is empty in either case.
                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sInDatasetName, sOutFName, CStr(False), "", "")
                        'Write some information about the failure to the log.
                        GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)
                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 1

                    Else
                        ' Releases the new route output's layer and dataset before logging
                        ' success.
                        oECreateRoutes.ActiveLayer.Dispose()
                        oECreateRoutes.Dataset.Dispose()

                        Call GeneralConstants.WriteTransactionLogEntry(sMethodName, sInDatasetName, sOutFName, CStr(True), "", "")

                        Dim sMsg As String = "action_was_completed_successfully"
                        GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)

                        GeneralConstants.WriteToLogFile("log_end_line", "", False)
                        Return 0

                    End If

                End If

                ' Fall-through for an invalid run.
                GeneralConstants.WriteToLogFile("tool_execution_failed" & sErrMsg, sMethodName, True)
                GeneralConstants.WriteToLogFile("log_end_line", "", False)
                Return 1

            Catch ex As Exception
                ' Exceptions are logged by message and return 1.
                Dim sMsg As String = ex.Message & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sMsg, sMethodName, True)
                Return 1

            Finally
                ' Releases the input handle, which may be Nothing.
                ReleaseDataset(pInDataset)
            End Try

        End Function

#End Region

    End Class
End Namespace
