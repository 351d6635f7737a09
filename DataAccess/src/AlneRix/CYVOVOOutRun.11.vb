' Defines a set of commands on CYVOVOOutRun. Each command opens one vector dataset, or two for
' CopyFields, and writes a derived dataset under sOutFName through a GeometryTools or FieldEditor
' builder. Every command runs the same steps in order: open the input, run the licence checks,
' refuse an output name that already exists, call EnvironmentSetup.InitializeEnvironment, call the
' builder, then dispose the layer and dataset the builder returns. A command returns 0 only when
' the builder returns a dataset, and 1 otherwise. Failures and refusals go to
' GeneralConstants.WriteToLogFile instead of being thrown, and a Finally block releases each
' opened input. The local sAvail carries the message code (msg80, msg80a or msg107) from the
' licence and output checks to the final error line.
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

    ''' <summary>
    ''' Builds the largest inscribed circle of each input polygon into a new dataset at sOutFName.
    ''' Returns 0 on success and 1 on every failure, including a refused licence and a thrown
    ''' exception. Errors are reported through WriteToLogFile and are not rethrown.
    ''' </summary>
    Public Function PolygonsToMaxInscribedCircles(ByVal sInDatasetName As String, ByVal sOutFName As String) As Integer
        ' sFn names the command in log lines and is also the first argument of
        ' WriteTransactionLogEntry, so renaming it changes what the transaction log records.
        Dim sFn As String = "PolygonsToMaxInscribedCircles"
        Dim sLocalFakeGW As String = "PolygonsToMaxInscribedCircles_"
        Dim sItem As String = "PolygonsToMaxInscribedCircles_Item"

        Dim bBeta As Boolean
        Dim sMsg As String
        Dim bRetVal As Boolean
        Dim sAvail As String = String.Empty
        Dim bLic As Boolean
        Dim inDs As DatasetHandle = Nothing

        Try

            ' OpenDataset gets an empty second argument. A Nothing result ends the command with 1
            ' before any licence check, and the message appends the native layer's last error
            ' text. These early failures pass False as the log flag, while the later messages pass
            ' True.
            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")
            If inDs Is Nothing Then

                sMsg = "Failed to open source Dataset." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If
            ' Only this command and PolygonsToDeepestPoints require the opened input to report
            ' type ET_FILE. The other commands here accept whatever OpenDataset returns.
            If DatasetKind.GetDatasetType(inDs) <> ET_FILE Then

                sMsg = "Input dataset must be a file." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If

            ' RefreshLicense is called just before the counts are read. The test needs 2 ×
            ' CountBuffer(5) + CountBuffer(2) + CountBuffer(9) to equal exactly 10. Any other
            ' total calls ReportLicenseProblem with GWBasicItem and refuses the command with
            ' msg80, whatever bBeta receives.
            Call LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bBeta = LicenseChecker.ReportLicenseProblem(GWBasicItem)
                sAvail = "msg80"
                bLic = False
            Else
                ' Once the count test passes, a full licence level allows the command outright. A
                ' lower level is allowed only when HasExtension is set, and then only for small
                ' inputs. A lower level without the extension is refused with msg80a.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Features are counted only under a partial licence with the extension, so
                        ' a full licence never reads the layer count. An exception from the count
                        ' goes to the Catch block and returns 1.
                        Dim lNumFeat As Long = inDs.ActiveLayer.GetFeatureCount(1)
                        ' The limit is inclusive: an input of 100 features runs, while 101
                        ' features sets msg80 and refuses the command.
                        If lNumFeat > 100 Then
                            sAvail = "msg80"
                            bLic = False
                        Else
                            bLic = True
                        End If
                    Else
                        sAvail = "msg80a"
                        bLic = False
                    End If
                Else
                    bLic = True
                End If
            End If

            ' The output check runs only after the licence passes, so a licence refusal keeps its
            ' msg80 or msg80a code and is never replaced by msg107.
            If bLic = True Then
                ' When OutputExists is true for the output name, the command is refused with
                ' msg107.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sAvail = "msg107"
                    bLic = False
                Else
                    bLic = True
                End If
            End If

            ' Environment setup runs after both checks but before the refusal branch, so it also
            ' happens for commands that are then refused.
            bRetVal = EnvironmentSetup.InitializeEnvironment()
            bRetVal = EnvironmentSetup.InitializeEnvironment()

            If bLic Then
                sMsg = "Creating output polygon dataset"
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                ' The builder receives the open input handle and the output name. A Nothing result
                ' is the only failure signal tested, and it is recorded as a failed transaction.
                Dim outDs As DatasetHandle = GeometryTools.ogrCreateDataSetMaxInscribedCircles(inDs, sOutFName)
                If Not outDs Is Nothing Then
                    'Dispose everything and return
                    outDs.ActiveLayer.Dispose()
                    ' The layer is disposed before its dataset. The returned output handle goes
                    ' through these Dispose calls, while the input goes through ReleaseDataset in
                    ' Finally.
                    outDs.Dataset.Dispose()

                    ' A transaction entry is written only after the builder has been called, with
                    ' True here and False on the Nothing branch. Open failures, licence refusals
                    ' and msg107 refusals write no transaction entry.
                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, True, "", "")

                    sMsg = "Processing completed successfully"
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    ' The blank message with a False flag closes every run that reached the
                    ' builder or a refusal. The early open failures and the Catch path return
                    ' without it.
                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 0
                Else
                    ' sAvail is set only on paths that leave bLic False, so on this path it is
                    ' still String.Empty and the line logs "Error " with no code after it.
                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, False, "", "")
                    sMsg = "Error " + sAvail
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 1
                End If
            Else

                ' Refusals arrive here with sAvail set to msg80 (count test failed, or more than
                ' 100 features), msg80a (partial licence without the extension) or msg107 (output
                ' name already exists).
                sMsg = "Error " + sAvail
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                Call GeneralConstants.WriteToLogFile("", "", False)

                Return 1

            End If

        Catch Excep As Exception

            ' Any exception, including one from opening the input or counting its features, ends
            ' the command with 1. The message is the exception text plus GetLastErrorMessage.
            sMsg = Excep.Message + NativeMethods.GetLastErrorMessage()
            Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

            Return 1
        Finally
            ' Finally runs on every return, including the early open failure where inDs is still
            ' Nothing, and the Catch path.
            ReleaseDataset(inDs)

        End Try

    End Function

    ''' <summary>
    ''' Follows the same steps as PolygonsToMaxInscribedCircles, including the ET_FILE test and the
    ''' 100-feature limit under a partial licence, but builds the output with
    ''' ogrCreateDataSetDeepestPoints. Returns 0 only when that builder returns a dataset.
    ''' </summary>
    Public Function PolygonsToDeepestPoints(ByVal sInDatasetName As String, ByVal sOutFName As String) As Integer
        Dim sFn As String = "PolygonsToDeepestPoints"
        Dim sLocalFakeGW As String = "PolygonsToDeepestPoints_"
        Dim sItem As String = "PolygonsToDeepestPoints_Item"

        Dim bBeta As Boolean
        Dim sMsg As String
        Dim bRetVal As Boolean
        Dim sAvail As String = String.Empty
        Dim bLic As Boolean
        Dim inDs As DatasetHandle = Nothing

        Try

            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")
            If inDs Is Nothing Then

                sMsg = "Failed to open source Dataset." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If
            ' A mismatch returns 1 before the licence is refreshed, so a wrongly typed input never
            ' reaches ReportLicenseProblem.
            If DatasetKind.GetDatasetType(inDs) <> ET_FILE Then

                sMsg = "Input dataset must be a file." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If

            Call LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bBeta = LicenseChecker.ReportLicenseProblem(GWBasicItem)
                sAvail = "msg80"
                bLic = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        Dim lNumFeat As Long = inDs.ActiveLayer.GetFeatureCount(1)
                        If lNumFeat > 100 Then
                            sAvail = "msg80"
                            bLic = False
                        Else
                            bLic = True
                        End If
                    Else
                        sAvail = "msg80a"
                        bLic = False
                    End If
                Else
                    bLic = True
                End If
            End If

            If bLic = True Then
                ' The output name is tested only after the licence passes. An existing output
                ' refuses the command with msg107 and no transaction entry.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sAvail = "msg107"
                    bLic = False
                Else
                    bLic = True
                End If
            End If

            bRetVal = EnvironmentSetup.InitializeEnvironment()
            bRetVal = EnvironmentSetup.InitializeEnvironment()

            If bLic Then
                sMsg = "Creating output polygon dataset"
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                ' Any exception from this builder goes to Catch, which logs the exception text and
                ' returns 1 without a transaction entry.
                Dim outDs As DatasetHandle = GeometryTools.ogrCreateDataSetDeepestPoints(inDs, sOutFName)
                If Not outDs Is Nothing Then
                    'Dispose everything and return
                    outDs.ActiveLayer.Dispose()
                    outDs.Dataset.Dispose()

                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, True, "", "")

                    sMsg = "Processing completed successfully"
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 0
                Else
                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, False, "", "")
                    sMsg = "Error " + sAvail
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 1
                End If
            Else

                sMsg = "Error " + sAvail
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                Call GeneralConstants.WriteToLogFile("", "", False)

                Return 1

            End If

        Catch Excep As Exception

            ' Exceptions from opening, counting features or building all end here, with the native
            ' last error appended to the exception message.
            sMsg = Excep.Message + NativeMethods.GetLastErrorMessage()
            Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

            Return 1
        Finally
            ReleaseDataset(inDs)
        End Try

    End Function

    ''' <summary>
    ''' This command has no ET_FILE test, so any dataset OpenDataset can open proceeds to the
    ''' licence checks. The output comes from the shared ogrCreateDataSetByType builder.
    ''' </summary>
    Public Function PolygonsToEqualAreaCircles(ByVal sInDatasetName As String, ByVal sOutFName As String) As Integer
        Dim sFn As String = "PolygonsToEqualAreaCircles"
        Dim sLocalFakeGW As String = "PolygonsToEqualAreaCircles_"
        Dim sItem As String = "PolygonsToEqualAreaCircles_Item"

        Dim bBeta As Boolean
        Dim sMsg As String
        Dim bRetVal As Boolean
        Dim sAvail As String = String.Empty
        Dim bLic As Boolean
        Dim inDs As DatasetHandle = Nothing

        Try

            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")
            If inDs Is Nothing Then

                sMsg = "Failed to open source Dataset." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If

            Call LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bBeta = LicenseChecker.ReportLicenseProblem(GWBasicItem)
                sAvail = "msg80"
                bLic = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        Dim lNumFeat As Long = inDs.ActiveLayer.GetFeatureCount(1)
                        If lNumFeat > 100 Then
                            sAvail = "msg80"
                            bLic = False
                        Else
                            bLic = True
                        End If
                    Else
                        sAvail = "msg80a"
                        bLic = False
                    End If
                Else
                    bLic = True
                End If
            End If

            If bLic = True Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sAvail = "msg107"
                    bLic = False
                Else
                    bLic = True
                End If
            End If

            bRetVal = EnvironmentSetup.InitializeEnvironment()
            bRetVal = EnvironmentSetup.InitializeEnvironment()

            If bLic Then
                sMsg = "Creating output polygon dataset"
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                ' "ShpArea(Sq Units)", "NONE" and 0.0 are the type, alignment and distance this
                ' command passes to the shared builder. The envelope, circle, convex-polygon and
                ' rectangle commands call the same method with other type strings.
                Dim outDs As DatasetHandle = GeometryTools.ogrCreateDataSetByType(inDs, sOutFName, "ShpArea(Sq Units)", "NONE", 0.0)
                If Not outDs Is Nothing Then
                    'Dispose everything and return
                    outDs.ActiveLayer.Dispose()
                    outDs.Dataset.Dispose()

                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, True, "", "")

                    sMsg = "Processing completed successfully"
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 0
                Else
                    ' A Nothing result from the builder is logged as a False transaction before
                    ' the error line, so the transaction log records every builder attempt,
                    ' successful or not.
                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, False, "", "")
                    sMsg = "Error " + sAvail
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 1
                End If
            Else

                sMsg = "Error " + sAvail
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                Call GeneralConstants.WriteToLogFile("", "", False)

                Return 1

            End If


        Catch Excep As Exception
            ' Catch returns 1 without writing a transaction entry, even when the exception came
            ' from the builder after the licence passed.
            sMsg = Excep.Message + NativeMethods.GetLastErrorMessage()
            Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

            Return 1
        Finally
            ' The input is released here whether the command returned 0, returned 1 or threw.
            ReleaseDataset(inDs)
        End Try

    End Function

    ''' <summary>
    ''' dExpandDistance defaults to 0.0 and is passed unchanged as the builder's last argument. No
    ''' range check is made here, so zero, negative or very large values reach the builder as given.
    ''' </summary>
    Public Function FeaturesToEnvelopes(ByVal sInDatasetName As String,
                                        ByVal sOutFName As String,
                                        Optional ByVal dExpandDistance As Double = 0.0) As Integer

        Dim sFn As String = "FeaturesToEnvelopes"
        Dim sLocalFakeGW As String = "FeaturesToEnvelopes_"
        Dim sItem As String = "FeaturesToEnvelopes_Item"

        Dim bBeta As Boolean
        Dim sMsg As String
        Dim bRetVal As Boolean
        Dim sAvail As String = String.Empty
        Dim bLic As Boolean
        Dim inDs As DatasetHandle = Nothing

        Try

            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")
            If inDs Is Nothing Then

                sMsg = "Failed to open source Dataset." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If

            Call LicenseChecker.RefreshLicense()
            ' The licence gate is the same as in the other commands. Under a partial licence with
            ' the extension, the 100-feature limit is applied before the output check.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bBeta = LicenseChecker.ReportLicenseProblem(GWBasicItem)
                sAvail = "msg80"
                bLic = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        Dim lNumFeat As Long = inDs.ActiveLayer.GetFeatureCount(1)
                        If lNumFeat > 100 Then
                            sAvail = "msg80"
                            bLic = False
                        Else
                            bLic = True
                        End If
                    Else
                        sAvail = "msg80a"
                        bLic = False
                    End If
                Else
                    bLic = True
                End If
            End If

            If bLic = True Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sAvail = "msg107"
                    bLic = False
                Else
                    bLic = True
                End If
            End If

            bRetVal = EnvironmentSetup.InitializeEnvironment()
            bRetVal = EnvironmentSetup.InitializeEnvironment()

            If bLic Then
                sMsg = "Creating output polygon dataset"
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                ' This is the only command that forwards a caller-supplied distance. The others
                ' pass 0.0 to the same builder.
                Dim outDs As DatasetHandle = GeometryTools.ogrCreateDataSetByType(inDs, sOutFName, "Envelope", "NONE", dExpandDistance)
                If Not outDs Is Nothing Then
                    'Dispose everything and return
                    outDs.ActiveLayer.Dispose()
                    outDs.Dataset.Dispose()

                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, True, "", "")

                    sMsg = "Processing completed successfully"
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 0
                Else
                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, False, "", "")
                    sMsg = "Error " + sAvail
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 1
                End If

            Else

                sMsg = "Error " + sAvail
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                Call GeneralConstants.WriteToLogFile("", "", False)

                Return 1

            End If


        Catch Excep As Exception
            ' An exception from the builder, for example one caused by the distance value, ends
            ' here with 1 and no transaction entry.
            sMsg = Excep.Message + NativeMethods.GetLastErrorMessage()
            Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

            Return 1
        Finally
            ReleaseDataset(inDs)
        End Try

    End Function

    ''' <summary>
    ''' Takes no options. Only the "Circle" type string distinguishes it from the other
    ''' shared-builder commands.
    ''' </summary>
    Public Function FeaturesToCircles(ByVal sInDatasetName As String, ByVal sOutFName As String) As Integer

        Dim sFn As String = "FeaturesToCircles"
        Dim sLocalFakeGW As String = "FeaturesToCircles_"
        Dim sItem As String = "FeaturesToCircles_Item"

        Dim bBeta As Boolean
        Dim sMsg As String
        Dim bRetVal As Boolean
        Dim sAvail As String = String.Empty
        Dim bLic As Boolean
        Dim inDs As DatasetHandle = Nothing

        Try

            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")
            If inDs Is Nothing Then

                sMsg = "Failed to open source Dataset." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If

            Call LicenseChecker.RefreshLicense()
            ' As in the other commands, a total other than 10 refuses the run with msg80 whatever
            ' the licence level.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bBeta = LicenseChecker.ReportLicenseProblem(GWBasicItem)
                sAvail = "msg80"
                bLic = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        Dim lNumFeat As Long = inDs.ActiveLayer.GetFeatureCount(1)
                        If lNumFeat > 100 Then
                            sAvail = "msg80"
                            bLic = False
                        Else
                            bLic = True
                        End If
                    Else
                        sAvail = "msg80a"
                        bLic = False
                    End If
                Else
                    bLic = True
                End If
            End If

            If bLic = True Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sAvail = "msg107"
                    bLic = False
                Else
                    bLic = True
                End If
            End If

            bRetVal = EnvironmentSetup.InitializeEnvironment()
            bRetVal = EnvironmentSetup.InitializeEnvironment()

            If bLic Then
                sMsg = "Creating output polygon dataset"
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                ' The alignment is fixed at "NONE" and the distance at 0.0 for circles.
                Dim outDs As DatasetHandle = GeometryTools.ogrCreateDataSetByType(inDs, sOutFName, "Circle", "NONE", 0.0)
                If Not outDs Is Nothing Then
                    'Dispose everything and return
                    outDs.ActiveLayer.Dispose()
                    outDs.Dataset.Dispose()

                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, True, "", "")

                    sMsg = "Processing completed successfully"
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 0
                Else
                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, False, "", "")
                    sMsg = "Error " + sAvail
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 1
                End If

            Else

                sMsg = "Error " + sAvail
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                Call GeneralConstants.WriteToLogFile("", "", False)

                Return 1

            End If


        Catch Excep As Exception
            sMsg = Excep.Message + NativeMethods.GetLastErrorMessage()
            Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

            Return 1
        Finally
            ' Each command releases only its own input handle. The output handle is disposed
            ' inside the success branch.
            ReleaseDataset(inDs)
        End Try

    End Function

    ''' <summary>
    ''' Takes no options and uses the "ConvexPolygon" type string with the same open, licence,
    ''' output and builder steps.
    ''' </summary>
    Public Function FeaturesToConvexPolygons(ByVal sInDatasetName As String, ByVal sOutFName As String) As Integer

        Dim sFn As String = "FeaturesToConvexPolygons"
        Dim sLocalFakeGW As String = "FeaturesToConvexPolygons_"
        Dim sItem As String = "FeaturesToConvexPolygons_Item"

        Dim bBeta As Boolean
        Dim sMsg As String
        Dim bRetVal As Boolean
        Dim sAvail As String = String.Empty
        Dim bLic As Boolean
        Dim inDs As DatasetHandle = Nothing

        Try

            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")
            If inDs Is Nothing Then

                sMsg = "Failed to open source Dataset." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If

            Call LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bBeta = LicenseChecker.ReportLicenseProblem(GWBasicItem)
                sAvail = "msg80"
                bLic = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        Dim lNumFeat As Long = inDs.ActiveLayer.GetFeatureCount(1)
                        If lNumFeat > 100 Then
                            sAvail = "msg80"
                            bLic = False
                        Else
                            bLic = True
                        End If
                    Else
                        sAvail = "msg80a"
                        bLic = False
                    End If
                Else
                    bLic = True
                End If
            End If

            If bLic = True Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sAvail = "msg107"
                    bLic = False
                Else
                    bLic = True
                End If
            End If

            bRetVal = EnvironmentSetup.InitializeEnvironment()
            bRetVal = EnvironmentSetup.InitializeEnvironment()

            If bLic Then
                sMsg = "Creating output polygon dataset"
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                ' The builder is given the open input handle directly, so the input stays open
                ' until Finally releases it after the builder returns.
                Dim outDs As DatasetHandle = GeometryTools.ogrCreateDataSetByType(inDs, sOutFName, "ConvexPolygon", "NONE", 0.0)
                If Not outDs Is Nothing Then
                    'Dispose everything and return
                    outDs.ActiveLayer.Dispose()
                    outDs.Dataset.Dispose()

                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, True, "", "")

                    sMsg = "Processing completed successfully"
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 0
                Else
                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, False, "", "")
                    sMsg = "Error " + sAvail
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 1
                End If

            Else

                sMsg = "Error " + sAvail
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                Call GeneralConstants.WriteToLogFile("", "", False)

                Return 1

            End If

        Catch Excep As Exception
            sMsg = Excep.Message + NativeMethods.GetLastErrorMessage()
            Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

            Return 1
        Finally
            ' Release happens after any Return value has been chosen, so a failure while releasing
            ' cannot change a result already decided.
            ReleaseDataset(inDs)
        End Try

    End Function

    ''' <summary>
    ''' sAlignment defaults to an empty string, which falls into the unknown-option branch and
    ''' becomes NONE. An explicit Nothing makes ToUpper throw inside the Try, and the command
    ''' returns 1.
    ''' </summary>
    Public Function FeaturesToRectangles(ByVal sInDatasetName As String, ByVal sOutFName As String, Optional sAlignment As String = "") As Integer
        Dim sFn As String = "FeaturesToRectangles"
        Dim sLocalFakeGW As String = "FeaturesToRectangles_"
        Dim sItem As String = "FeaturesToRectangles_Item"

        Dim bBeta As Boolean
        Dim sMsg As String
        Dim bRetVal As Boolean
        Dim sAvail As String = String.Empty
        Dim bLic As Boolean
        Dim inDs As DatasetHandle = Nothing

        Try
            ' sAlign is chosen after the input opens, so an open failure returns 1 before any
            ' alignment notice is logged.
            Dim sAlign As String
            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")
            If inDs Is Nothing Then

                sMsg = "Failed to open source Dataset." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If

            ' Matching uses ToUpper, so "xy" becomes "XY". "Y" maps to NONE, the same as any
            ' unrecognised value, while "X" and "XY" pass through, so the builder only ever
            ' receives NONE, X or XY.
            If sAlignment.ToUpper = "Y" Then
                sAlign = "NONE"
            ElseIf sAlignment.ToUpper = "X" Then
                sAlign = "X"
            ElseIf sAlignment.ToUpper = "XY" Then
                sAlign = "XY"
            Else
                ' An unrecognised option is logged as a notice and does not stop the command,
                ' which continues with NONE.
                sMsg = "Unknown alignment option, NONE is assumed."
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)
                sAlign = "NONE"
            End If

            Call LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bBeta = LicenseChecker.ReportLicenseProblem(GWBasicItem)
                sAvail = "msg80"
                bLic = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        Dim lNumFeat As Long = inDs.ActiveLayer.GetFeatureCount(1)
                        If lNumFeat > 100 Then
                            sAvail = "msg80"
                            bLic = False
                        Else
                            bLic = True
                        End If
                    Else
                        sAvail = "msg80a"
                        bLic = False
                    End If
                Else
                    bLic = True
                End If
            End If

            If bLic = True Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sAvail = "msg107"
                    bLic = False
                Else
                    bLic = True
                End If
            End If

            bRetVal = EnvironmentSetup.InitializeEnvironment()
            bRetVal = EnvironmentSetup.InitializeEnvironment()

            If bLic Then
                sMsg = "Creating output polygon dataset"
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                ' The chosen alignment is the fourth builder argument. The type is "Rectangle" and
                ' the distance is fixed at 0.0.
                Dim outDs As DatasetHandle = GeometryTools.ogrCreateDataSetByType(inDs, sOutFName, "Rectangle", sAlign, 0.0)
                If Not outDs Is Nothing Then
                    'Dispose everything and return
                    outDs.ActiveLayer.Dispose()
                    outDs.Dataset.Dispose()

                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, True, "", "")

                    sMsg = "Processing completed successfully"
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 0
                Else
                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sInDatasetName, sOutFName, False, "", "")
                    sMsg = "Error " + sAvail
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 1
                End If

            Else

                sMsg = "Error " + sAvail
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                Call GeneralConstants.WriteToLogFile("", "", False)

                Return 1

            End If

        Catch Excep As Exception
            sMsg = Excep.Message + NativeMethods.GetLastErrorMessage()
            Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

            Return 1
        Finally
            ReleaseDataset(inDs)
        End Try

    End Function

    ''' <summary>
    ''' Parameters are ordered target, source, output, field list. The target is opened first, and
    ''' its name is the input recorded in the transaction log.
    ''' </summary>
    Public Function CopyFields(ByVal sTargetDatasetName As String, ByVal sSourceDatasetName As String, ByVal sOutFName As String, ByVal sFieldList As String) As Integer
        Dim sFn As String = "CopyFields"
        Dim sLocalFakeGW As String = "CopyFields_"
        Dim sItem As String = "CopyFields_Item"

        Dim bBeta As Boolean
        Dim sMsg As String
        Dim bRetVal As Boolean
        Dim sAvail As String = String.Empty
        Dim bLic As Boolean
        Dim inDs As DatasetHandle = Nothing
        ' Both handles start as Nothing and both are released in Finally, so when the source fails
        ' to open after the target opened, the target is still released.
        Dim inSDs As DatasetHandle = Nothing

        Try
            Dim sOutDName As String
            inDs = DatasetHandle.OpenDataset(sTargetDatasetName, "")
            If inDs Is Nothing Then

                sMsg = "Failed to open target Dataset." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If

            ' The source open failure has its own message, distinct from the target's, so the log
            ' shows which of the two names failed.
            inSDs = DatasetHandle.OpenDataset(sSourceDatasetName, "")
            If inSDs Is Nothing Then

                sMsg = "Failed to open source Dataset." + NativeMethods.GetLastErrorMessage()
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)

                Return 1
            End If

            sOutDName = FolderValidator.sFileName(sOutFName)

            Call LicenseChecker.RefreshLicense()
            ' The count test is the same as in the other commands, but the feature-count limit
            ' that follows is absent here.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bBeta = LicenseChecker.ReportLicenseProblem(GWBasicItem)
                sAvail = "msg80"
                bLic = False
            Else
                ' Under a partial licence, sAvail is set to msg80a before the extension is tested.
                ' With the extension, the command runs at any feature count; without it, the
                ' command is refused with msg80a.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sAvail = "msg80a"
                    If LicenseState.HasExtension Then
                        bLic = True
                    Else
                        bLic = False
                    End If
                Else
                    bLic = True
                End If
            End If

            ' An existing output still refuses the command with msg107 after the licence passes.
            If bLic = True Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sAvail = "msg107"
                    bLic = False
                Else
                    bLic = True
                End If
            End If

            bRetVal = EnvironmentSetup.InitializeEnvironment()
            bRetVal = EnvironmentSetup.InitializeEnvironment()

            If bLic Then
                sMsg = "Creating output polygon dataset"
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                ' The field list is resolved against the source dataset under the label "Source
                ' Fields". This happens after the licence and output checks and after environment
                ' setup.
                Dim slFields As List(Of String) = UpdateRuleParser.ParseFieldList(inSDs, sFieldList, "Source Fields")
                ' An empty result returns 1 at once, without a transaction entry or the blank
                ' closing log line.
                If (slFields.Count = 0) Then
                    sMsg = "No fields were selected for copying" + NativeMethods.GetLastErrorMessage()
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, False)
                    Return 1
                End If
                ' ogrCopyFields receives both open handles, the output name and the parsed list.
                ' As with the geometry builders, a Nothing result is the only failure signal
                ' tested.
                Dim outDs As DatasetHandle = FieldEditor.ogrCopyFields(inDs, inSDs, sOutFName, slFields)
                If Not outDs Is Nothing Then
                    'Dispose everything and return
                    outDs.ActiveLayer.Dispose()
                    outDs.Dataset.Dispose()

                    ' The source dataset name goes in the last argument of the transaction entry,
                    ' while the target name takes the input position.
                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sTargetDatasetName, sOutFName, True, "", sSourceDatasetName)

                    sMsg = "Processing completed successfully"
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 0
                Else
                    ' Under a partial licence with the extension, sAvail still holds msg80a here,
                    ' so that code appears in the error line. Under a full licence it is empty.
                    Call GeneralConstants.WriteTransactionLogEntry(sFn, sTargetDatasetName, sOutFName, False, "", sSourceDatasetName)
                    sMsg = "Error " + sAvail
                    Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                    Call GeneralConstants.WriteToLogFile("", "", False)

                    Return 1
                End If
            Else

                sMsg = "Error " + sAvail
                Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

                Call GeneralConstants.WriteToLogFile("", "", False)

                Return 1

            End If

        Catch Excep As Exception
            ' Exceptions from either open, from field parsing or from the copy end here with 1.
            ' Both handles are then released in Finally.
            sMsg = Excep.Message + NativeMethods.GetLastErrorMessage()
            Call GeneralConstants.WriteToLogFile(sMsg, sFn, True)

            Return 1
        Finally
            ' Target then source are released on every exit, each call receiving Nothing if that
            ' dataset was never opened.
            ReleaseDataset(inDs)
            ReleaseDataset(inSDs)
        End Try

    End Function

End Class
End Namespace
