Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun
    'run functions return 0 if successful, 1 if failed
    '****************************************************************************************************
    Public Function CleanContourGaps(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                     ByVal dMaxGapToFill As Double, ByVal sElevationField As String) As Integer
        'This function removes small gaps from a polyline layer, representing a contour depiction.

        Dim sLogFName As String = "CleanContourGaps.log"
        'open up an error file to report error and status messaages
        Dim sErrorMsgsFName As String = "CleanContourGaps.err"
        Dim sProblemFeatsFName As String = "ClosureProblems.shp"
        Dim bErrorsLogged As Boolean = False
        Dim bProblemsLogged As Boolean = False
        Dim apInDataset As DatasetHandle = Nothing

        ' Everything from the open onward runs inside this Try, so any exception returns 1 instead
        ' of reaching the caller.
        Try
            Dim sUserErrMsg As String = String.Empty
            Dim sRecord As String

            'open up the source dataset, then check it
            apInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If apInDataset Is Nothing Then
                ' Open and geometry failures return before the licence check. They log with the
                ' third argument False, unlike the later records, and write no DDX record.
                sRecord = gERRORUNABLETOOPENDATASET & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If
            ' Only plain geomPOLYLINE input is accepted. A geomMPOLYLINE input is refused here,
            ' although the split and snap commands accept it as a reference.
            If DatasetKind.GetGeometryType(apInDataset) <> geomPOLYLINE Then
                sRecord = gERRORNOTTARGETGEOMETRY & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If

            'check operation
            Dim bOKToCont As Boolean
            LicenseChecker.RefreshLicense()
            ' The run goes on only when twice CountBuffer(5) plus CountBuffer(2) plus
            ' CountBuffer(9) sums to exactly 10. Any other sum refuses this command and registers
            ' the failure under gsFREEOPERATION. This test follows RefreshLicense, and that order
            ' should be kept.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bReported As Boolean = LicenseChecker.ReportLicenseProblem(gsFREEOPERATION)
                sUserErrMsg = gERRORFREEFUNCNOTAVAILABLE
                bOKToCont = False
            Else
                ' Unrestricted levels skip both the extension test and the feature cap. Restricted
                ' levels need the extension.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'get the feature count for this layer
                        Dim iFeatCnt As Long = apInDataset.ActiveLayer.GetFeatureCount(1)
                        ' A restricted licence with the extension handles at most 100 features, so
                        ' 100 still runs and 101 is refused. In GDAL, a nonzero force argument
                        ' makes the driver count the features even if that takes a full scan.
                        If iFeatCnt > 100 Then
                            'this function is commercial and this file is too large
                            sUserErrMsg = gERRORSLICEBADNET1 & gERRORFREEFUNCNOTAVAILABLE
                            bOKToCont = False
                        Else
                            bOKToCont = True
                        End If
                    Else
                        sUserErrMsg = gERRORNOEXTENSION
                        bOKToCont = False
                    End If
                Else
                    bOKToCont = True
                End If
            End If

            'check output : better m.b. non-existant
            If bOKToCont Then
                ' An existing output is never overwritten, because the command refuses it instead.
                ' This test runs only after the licence passed, so a licence refusal keeps its own
                ' message in sUserErrMsg.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserErrMsg = gERROROUTDATASETEXISTS
                    bOKToCont = False
                Else
                    'that's fine
                    bOKToCont = True
                End If
            End If

            'clean up the error messages file on disk if it exists
            Dim bSynchOK As Boolean = EnvironmentSetup.InitializeEnvironment()
            ' Both clears run whether or not the checks passed, before any started record is
            ' written.
            bSynchOK = EnvironmentSetup.InitializeEnvironment()

            'send the status message to the log
            If bOKToCont = True Then
                sRecord = gUSERSTATUSSTARTEDFNC
                ' The started record is written only once every check has passed. A refused run
                ' logs just gERRORFAILED with its reason.
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                'call the function to fill small gaps
                Dim apRetLayer As DatasetHandle
                ' The arguments go in a different order than in this method's signature: the core
                ' takes sElevationField before dMaxGapToFill. Keep that order if either signature
                ' changes.
                apRetLayer = DistanceSelectors.CleanContourGaps(apInDataset, sOutFName, sElevationField, dMaxGapToFill)
                ' Nothing back from the core means failure. The output is then logged with "False"
                ' and the run returns 1. On this path sUserErrMsg is still empty, so only
                ' gERRORFAILED is logged.
                If Not apRetLayer Is Nothing Then
                    'close the datasets
                    apRetLayer.ActiveLayer.Dispose()
                    ' The layer is disposed before its dataset because an OGR layer belongs to its
                    ' data source and is not valid once that source is closed.
                    apRetLayer.Dataset.Dispose()
                    ' The success flag is written as text, so CStr(True) gives "True" and
                    ' CStr(False) gives "False".
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sRecord = gUSERSTATUSENDEDFNC
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                    sRecord = gSBLANKSTRING
                    ' This blank record is written without sLogFName, unlike the records before
                    ' it.
                    GeneralConstants.WriteToLogFile(sRecord)

                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sRecord = gERRORFAILED & sUserErrMsg
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)

                    Return 1
                End If
            Else
                ' sUserErrMsg holds the first reason that refused the run: the licence sum, a
                ' missing extension, the size cap or an existing output. Each check runs only if
                ' the earlier ones passed.
                sRecord = gERRORFAILED & sUserErrMsg
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                sRecord = gSBLANKSTRING
                GeneralConstants.WriteToLogFile(sRecord)

                Return 1
            End If

        Catch ex As Exception
            ' An exception logs only its message and GetNewLine. No DDX record and no blank record
            ' follow it.
            Dim sRecord As String = ex.Message & NativeMethods.GetNewLine()
            GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

            Return 1
        Finally
            'any final cleanup
            ReleaseDataset(apInDataset)
        End Try
    End Function
    '****************************************************************************************************
    Public Function SplitPolylinesWithLayer(ByVal sInDatasetName As String, ByVal sReferenceDatasetName As String,
                                            ByVal sOutFName As String, Optional ByVal dSearchTol As Double = 0.0,
                                            Optional ByVal sUpdateRules As String = "") As Integer
        'This function splits the features in a polyline dataset where each feature intersects or
        'is closer than a passed tolerance to a Point/Polyline/Polygon dataset.
        Dim sLogFName As String = "SplitPolylinesWithLayer.log"
        'open up an error file to report error and status messaages
        Dim sErrorMsgsFName As String = "SplitPolylinesWithLayer.err"
        Dim sProblemFeatsFName As String = "ClosureProblems.shp"
        Dim bErrorsLogged As Boolean = False
        Dim bProblemsLogged As Boolean = False
        Dim apInDataset As DatasetHandle = Nothing
        Dim apRefDataset As DatasetHandle = Nothing

        Try
            Dim sUserErrMsg As String = String.Empty
            Dim sRecord As String

            'open up the source dataset, then check it
            apInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If apInDataset Is Nothing Then
                sRecord = gERRORUNABLETOOPENDATASET & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If
            If DatasetKind.GetGeometryType(apInDataset) <> geomPOLYLINE Then
                sRecord = gERRORNOTTARGETGEOMETRY & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If

            'open up the reference dataset
            ' A reference open failure returns before the licence check, the same way a source
            ' open failure does. The reference geometry is not checked here, only read for the
            ' dispatch below.
            apRefDataset = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            If apRefDataset Is Nothing Then
                sRecord = gERRORUNABLETOOPENREFDATASET & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If
            'get the geometry type of the reference layer
            Dim sRefGeom As String = DatasetKind.GetGeometryType(apRefDataset)

            'set up a dictionary to hold the text version of the update info
            Dim dictColMapRecs As System.Collections.Generic.Dictionary(Of String,
                                                                          String) = UpdateRuleParser.ParseUpdateRules(apInDataset,
                                                                                                         sUpdateRules,
                                                                                                         gFIELDMAPDELIMITER)

            'check operation
            Dim bOKToCont As Boolean
            ' ParseUpdateRules has already run above, before the licence and output checks. Any
            ' exception it raises lands in the Catch and returns 1 even on a run that would have
            ' been refused. SplitPolylines parses only after its checks pass.
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bReported As Boolean = LicenseChecker.ReportLicenseProblem(gsFREEOPERATION)
                sUserErrMsg = gERRORFREEFUNCNOTAVAILABLE
                bOKToCont = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'get the feature count for both layers
                        Dim iSrcFeatCnt As Long = apInDataset.ActiveLayer.GetFeatureCount(1)
                        Dim iRefFeatCnt As Long = apRefDataset.ActiveLayer.GetFeatureCount(1)
                        ' The run is refused if either layer has more than 100 features. Both
                        ' counts are taken, even when the source alone is already over the cap.
                        If iSrcFeatCnt > 100 Or iRefFeatCnt > 100 Then
                            'this function is commercial and this file is too large
                            sUserErrMsg = gERRORSLICEBADNET1 & gERRORFREEFUNCNOTAVAILABLE
                            bOKToCont = False
                        Else
                            bOKToCont = True
                        End If
                    Else
                        sUserErrMsg = gERRORNOEXTENSION
                        bOKToCont = False
                    End If
                Else
                    bOKToCont = True
                End If
            End If

            'check output : better m.b. non-existant
            If bOKToCont Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserErrMsg = gERROROUTDATASETEXISTS
                    bOKToCont = False
                Else
                    'that's fine
                    bOKToCont = True
                End If
            End If

            'clean up the error messages file on disk if it exists
            Dim bSynchOK As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSynchOK = EnvironmentSetup.InitializeEnvironment()

            'send the status message to the log
            If bOKToCont = True Then
                sRecord = gUSERSTATUSSTARTEDFNC
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                'call the function to split the source lines with the reference layer
                Dim apRetSrcLayer As DatasetHandle
                ' Polyline and multipolyline references go to the line splitter, which never
                ' receives dSearchTol. Any other reference geometry goes to the feature splitter
                ' with the tolerance.
                If sRefGeom = geomPOLYLINE Or sRefGeom = geomMPOLYLINE Then
                    apRetSrcLayer = DistanceSelectors.SplitPolylinesWithLines(apInDataset, apRefDataset, sOutFName, dictColMapRecs)
                Else
                    apRetSrcLayer = DistanceSelectors.SplitPolylinesWithFeatures(apInDataset, apRefDataset, sOutFName, dSearchTol,
                                                                   dictColMapRecs)
                End If
                If Not apRetSrcLayer Is Nothing Then
                    'close the datasets
                    apRetSrcLayer.ActiveLayer.Dispose()
                    ' The returned layer is disposed before its dataset, as an OGR layer is not
                    ' valid after its data source is closed.
                    apRetSrcLayer.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sRecord = gUSERSTATUSENDEDFNC
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sRecord = gERRORFAILED & sUserErrMsg
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)

                    Return 1
                End If
            Else
                sRecord = gERRORFAILED & sUserErrMsg
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                sRecord = gSBLANKSTRING
                GeneralConstants.WriteToLogFile(sRecord)

                Return 1
            End If

        Catch ex As Exception
            Dim sRecord As String = ex.Message & NativeMethods.GetNewLine()
            GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

            Return 1
        Finally
            'any final cleanup
            ReleaseDataset(apInDataset)
            ReleaseDataset(apRefDataset)
        End Try
    End Function

    ''' <summary>
    ''' Snaps vertices of a polyline source to a reference layer within dSnapTol. sSnapToWhat takes
    ''' effect only for polyline or multipolyline references, while bSnapToZ and bKeepSourceSref
    ''' reach both snap routines. Returns 0 on success and 1 on any refusal, failure or exception.
    ''' </summary>
    Public Function SnapPolylines(ByVal sInDatasetName As String, ByVal sReferenceDatasetName As String,
                                  ByVal sOutFName As String, ByVal dSnapTol As Double, ByVal sSnapWhat As String,
                                  ByVal sSnapToWhat As String, Optional ByVal bSnapToZ As Boolean = False,
                                  Optional ByVal bKeepSourceSref As Boolean = True) As _
        Integer
        'This function snaps vertices of the features in a source layer to a target layer.

        Dim sLogFName As String = "SnapPolylines.log"
        'open up an error file to report error and status messaages
        Dim sErrorMsgsFName As String = "SnapPolylines.err"
        Dim sProblemFeatsFName As String = "ClosureProblems.shp"
        Dim bErrorsLogged As Boolean = False
        Dim bProblemsLogged As Boolean = False
        Dim apInDataset As DatasetHandle = Nothing
        Dim apRefDataset As DatasetHandle = Nothing

        Try
            Dim sUserErrMsg As String = String.Empty
            Dim sRecord As String

            'open up the source dataset, then check it
            apInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If apInDataset Is Nothing Then
                sRecord = gERRORUNABLETOOPENDATASET & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If
            If DatasetKind.GetGeometryType(apInDataset) <> geomPOLYLINE Then
                sRecord = gERRORNOTTARGETGEOMETRY & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If

            'open up the reference dataset
            ' The reference must open, but its geometry is only read for the dispatch and never
            ' refused here.
            apRefDataset = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            If apRefDataset Is Nothing Then
                sRecord = gERRORUNABLETOOPENREFDATASET & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If
            'get the geometry type of the reference layer
            Dim sRefGeom As String = DatasetKind.GetGeometryType(apRefDataset)

            'check operation
            Dim bOKToCont As Boolean
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bReported As Boolean = LicenseChecker.ReportLicenseProblem(gsFREEOPERATION)
                sUserErrMsg = gERRORFREEFUNCNOTAVAILABLE
                bOKToCont = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'get the feature count for both layers
                        Dim iSrcFeatCnt As Long = apInDataset.ActiveLayer.GetFeatureCount(1)
                        Dim iRefFeatCnt As Long = apRefDataset.ActiveLayer.GetFeatureCount(1)
                        ' The run is refused if either the source or the reference has more than
                        ' 100 features. Exactly 100 in each still runs.
                        If iSrcFeatCnt > 100 Or iRefFeatCnt > 100 Then
                            'this function is commercial and this file is too large
                            sUserErrMsg = gERRORSLICEBADNET1 & gERRORFREEFUNCNOTAVAILABLE
                            bOKToCont = False
                        Else
                            bOKToCont = True
                        End If
                    Else
                        sUserErrMsg = gERRORNOEXTENSION
                        bOKToCont = False
                    End If
                Else
                    bOKToCont = True
                End If
            End If

            'check output : better m.b. non-existant
            If bOKToCont Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserErrMsg = gERROROUTDATASETEXISTS
                    bOKToCont = False
                Else
                    'that's fine
                    bOKToCont = True
                End If
            End If

            'clean up the error messages file on disk if it exists
            Dim bSynchOK As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSynchOK = EnvironmentSetup.InitializeEnvironment()

            'send the status message to the log
            If bOKToCont = True Then
                sRecord = gUSERSTATUSSTARTEDFNC
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                'call the function to snap the source lines with the reference layer
                Dim apRetSrcLayer As DatasetHandle
                ' Line references go to SnapPolylinesToLines, which also gets sSnapToWhat. Point
                ' and polygon references go to SnapPolylinesToFeatures without it.
                If sRefGeom = geomPOLYLINE Or sRefGeom = geomMPOLYLINE Then
                    ' sErrorMsgsFName and sProblemFeatsFName are passed to the snap routines here,
                    ' so renaming them changes the file names those routines receive.
                    apRetSrcLayer = DistanceSelectors.SnapPolylinesToLines(apInDataset, apRefDataset, sOutFName, dSnapTol,
                                                                  sErrorMsgsFName, sProblemFeatsFName, sSnapWhat,
                                                                  sSnapToWhat, bSnapToZ, bKeepSourceSref)
                Else
                    apRetSrcLayer = DistanceSelectors.SnapPolylinesToFeatures(apInDataset, apRefDataset, sOutFName, dSnapTol,
                                                                sErrorMsgsFName, sProblemFeatsFName, sSnapWhat, bSnapToZ,
                                                                bKeepSourceSref)
                End If
                If Not apRetSrcLayer Is Nothing Then
                    'close the datasets
                    apRetSrcLayer.ActiveLayer.Dispose()
                    apRetSrcLayer.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sRecord = gUSERSTATUSENDEDFNC
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sRecord = gERRORFAILED & sUserErrMsg
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)

                    Return 1
                End If
            Else
                sRecord = gERRORFAILED & sUserErrMsg
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                sRecord = gSBLANKSTRING
                GeneralConstants.WriteToLogFile(sRecord)

                Return 1
            End If

        Catch ex As Exception
            Dim sRecord As String = ex.Message & NativeMethods.GetNewLine()
            GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

            Return 1
        Finally
            'any final cleanup
            ReleaseDataset(apInDataset)
            ReleaseDataset(apRefDataset)
        End Try
    End Function

    ''' <summary>
    ''' Splits the polyline layer where it overlaps itself, using sSplitOption and dSplitTol
    ''' unchanged. Unlike SplitPolylinesWithLayer, the update rules are parsed only after every
    ''' check has passed. Returns 0 on success, otherwise 1.
    ''' </summary>
    Public Function SplitPolylines(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                   ByVal sSplitOption As String, Optional ByVal dSplitTol As Double = 0.0,
                                   Optional ByVal sUpdateRules As String = "") As Integer
        'This function splits the polyline layer where they overlap themselves.


        Dim sLogFName As String = "SPlitPolylines.log"
        'open up an error file to report error and status messaages
        Dim sErrorMsgsFName As String = "SplitPolylines.err"
        Dim sProblemFeatsFName As String = "ClosureProblems.shp"
        Dim bErrorsLogged As Boolean = False
        Dim bProblemsLogged As Boolean = False
        Dim apInDataset As DatasetHandle = Nothing

        Try
            Dim sUserErrMsg As String = String.Empty
            Dim sRecord As String

            'open up the source dataset, then check it
            apInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If apInDataset Is Nothing Then
                sRecord = gERRORUNABLETOOPENDATASET & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If
            If DatasetKind.GetGeometryType(apInDataset) <> geomPOLYLINE Then
                sRecord = gERRORNOTTARGETGEOMETRY & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If

            'check operation
            Dim bOKToCont As Boolean
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bReported As Boolean = LicenseChecker.ReportLicenseProblem(gsFREEOPERATION)
                sUserErrMsg = gERRORFREEFUNCNOTAVAILABLE
                bOKToCont = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'get the feature count for this layer
                        Dim iSrcFeatCnt As Long = apInDataset.ActiveLayer.GetFeatureCount(1)
                        ' A restricted licence with the extension allows at most 100 source
                        ' features here.
                        If iSrcFeatCnt > 100 Then
                            'this function is commercial and this file is too large
                            sUserErrMsg = gERRORSLICEBADNET1 & gERRORFREEFUNCNOTAVAILABLE
                            bOKToCont = False
                        Else
                            bOKToCont = True
                        End If
                    Else
                        sUserErrMsg = gERRORNOEXTENSION
                        bOKToCont = False
                    End If
                Else
                    bOKToCont = True
                End If
            End If

            'check output : better m.b. non-existant
            If bOKToCont Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserErrMsg = gERROROUTDATASETEXISTS
                    bOKToCont = False
                Else
                    'that's fine
                    bOKToCont = True
                End If
            End If

            'clean up the error messages file on disk if it exists
            Dim bSynchOK As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSynchOK = EnvironmentSetup.InitializeEnvironment()

            'send the status message to the log
            If bOKToCont = True Then
                ' The started record is written before the update rules are parsed. An exception
                ' in ParseUpdateRules therefore leaves a started record with no ended record, and
                ' the Catch returns 1.
                sRecord = gUSERSTATUSSTARTEDFNC
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                'set up a dictionary to hold the text version of the update info
                Dim dictColMapRecs As System.Collections.Generic.Dictionary(Of String,
                                                                              String) = UpdateRuleParser.ParseUpdateRules(apInDataset,
                                                                                                             sUpdateRules,
                                                                                                             gFIELDMAPDELIMITER)

                'call the function to split the source lines where they overlap themselves
                Dim apRetSrcLayer As DatasetHandle
                apRetSrcLayer = DistanceSelectors.SplitPolylines(apInDataset, sOutFName, sSplitOption, dSplitTol, dictColMapRecs)
                If Not apRetSrcLayer Is Nothing Then
                    'close the datasets
                    apRetSrcLayer.ActiveLayer.Dispose()
                    apRetSrcLayer.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sRecord = gUSERSTATUSENDEDFNC
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sRecord = gERRORFAILED & sUserErrMsg
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)

                    Return 1
                End If
            Else
                sRecord = gERRORFAILED & sUserErrMsg
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                sRecord = gSBLANKSTRING
                GeneralConstants.WriteToLogFile(sRecord)

                Return 1
            End If

        Catch ex As Exception
            Dim sRecord As String = ex.Message & NativeMethods.GetNewLine()
            GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

            Return 1
        Finally
            'any final cleanup
            ReleaseDataset(apInDataset)
        End Try
    End Function

    ''' <summary>
    ''' iLinearPrecision, iAngularPrecision and dNodata are passed to the core unchanged. This
    ''' command has no feature cap for restricted licences.
    ''' </summary>
    Public Function PolylineZCharacteristics(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                             Optional ByVal iLinearPrecision As Integer = 2,
                                             Optional ByVal iAngularPrecision As Integer = 2,
                                             Optional ByVal dNodata As Double = 9999999999.0) As Integer
        'This function returns the minimum Z for the entire features, the maximum Z for the entire feature, and the
        'cardinal direction of the line (0..7, clockwise from North)

        'I need a logfile name for processing status and error messages
        Dim sLogFName As String = "PolylineZCharacteristics.log"
        'open up an error file to report error and status messaages
        Dim sErrorMsgsFName As String = "PolylineZCharacteristics.err"
        Dim sInFMeasFName As String = "FromMeas.shp"
        Dim bErrorsLogged As Boolean = False
        Dim bProblemsLogged As Boolean = False
        Dim apInDataset As DatasetHandle = Nothing

        Try
            Dim sUserErrMsg As String = String.Empty
            Dim sRecord As String

            'open up the source dataset, then check it
            apInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If apInDataset Is Nothing Then
                sRecord = gERRORUNABLETOOPENDATASET & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If
            If DatasetKind.GetGeometryType(apInDataset) <> geomPOLYLINE Then
                sRecord = gERRORNOTTARGETGEOMETRY & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If

            'check operation
            Dim bOKToCont As Boolean
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bReported As Boolean = LicenseChecker.ReportLicenseProblem(gsFREEOPERATION)
                sUserErrMsg = gERRORFREEFUNCNOTAVAILABLE
                bOKToCont = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    ' sUserErrMsg is set before the extension test, so the refused branch needs no
                    ' assignment of its own. Here a restricted licence needs only the extension,
                    ' with no feature count cap.
                    sUserErrMsg = gERRORNOEXTENSION
                    If LicenseState.HasExtension Then
                        bOKToCont = True
                    Else
                        bOKToCont = False
                    End If
                Else
                    bOKToCont = True
                End If
            End If

            'check output : better m.b. non-existant
            If bOKToCont Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserErrMsg = gERROROUTDATASETEXISTS
                    bOKToCont = False
                Else
                    'that's fine
                    bOKToCont = True
                End If
            End If

            'clean up the error messages file on disk if it exists
            Dim bSynchOK As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSynchOK = EnvironmentSetup.InitializeEnvironment()

            'send the status message to the log
            If bOKToCont = True Then
                sRecord = gUSERSTATUSSTARTEDFNC
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                'send this specific subset to the core processing function for processing
                Dim apRetSrcLayer As DatasetHandle
                ' The output file is checked above, before this call, so the core never sees an
                ' existing sOutFName.
                apRetSrcLayer = DistanceSelectors.PolylineZCharacteristics(apInDataset, sOutFName, iLinearPrecision,
                                                                 iAngularPrecision, dNodata)
                If Not apRetSrcLayer Is Nothing Then
                    'close the datasets
                    apRetSrcLayer.ActiveLayer.Dispose()
                    apRetSrcLayer.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sRecord = gUSERSTATUSENDEDFNC
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sRecord = gERRORFAILED & sUserErrMsg
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)

                    Return 1
                End If
            Else
                sRecord = gERRORFAILED & sUserErrMsg
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                sRecord = gSBLANKSTRING
                GeneralConstants.WriteToLogFile(sRecord)

                Return 1
            End If

        Catch ex As Exception
            Dim sRecord As String

            sRecord = ex.Message & NativeMethods.GetNewLine()
            GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

            Return 1
        Finally
            'any final cleanup
            ReleaseDataset(apInDataset)
        End Try
    End Function
    ''' <summary>
    ''' Computes per-feature characteristics at iPrecision. bCalculateFract is passed through to the
    ''' core. A restricted licence is limited to 100 features here.
    ''' </summary>
    Public Function PolylineCharacteristics(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                            Optional ByVal iPrecision As Integer = 2,
                                            Optional ByVal bCalculateFract As Boolean = False) As Integer
        'This function calculates the characteristics of the features in a polyline layer.

        Dim sLogFName As String = "PolylineCharacteristics.log"
        'open up an error file to report error and status messaages
        Dim sErrorMsgsFName As String = "PolylineCharacteristics.err"
        Dim sInFMeasFName As String = "FromMeas.shp"
        Dim bErrorsLogged As Boolean = False
        Dim bProblemsLogged As Boolean = False
        Dim apInDataset As DatasetHandle = Nothing

        Try
            Dim sUserErrMsg As String = String.Empty
            Dim sRecord As String

            'open up the source dataset, then check it
            apInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If apInDataset Is Nothing Then
                sRecord = gERRORUNABLETOOPENDATASET & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If
            If DatasetKind.GetGeometryType(apInDataset) <> geomPOLYLINE Then
                sRecord = gERRORNOTTARGETGEOMETRY & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If

            'check operation
            Dim bOKToCont As Boolean
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bReported As Boolean = LicenseChecker.ReportLicenseProblem(gsFREEOPERATION)
                sUserErrMsg = gERRORFREEFUNCNOTAVAILABLE
                bOKToCont = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        'get the feature count for this layer
                        Dim iFeatCnt As Long = apInDataset.ActiveLayer.GetFeatureCount(1)
                        ' Exactly 100 features still run, and anything above is refused under a
                        ' restricted licence with the extension.
                        If iFeatCnt > 100 Then
                            'this function is commercial and this file is too large
                            sUserErrMsg = gERRORSLICEBADNET1 & gERRORFREEFUNCNOTAVAILABLE
                            bOKToCont = False
                        Else
                            bOKToCont = True
                        End If
                    Else
                        sUserErrMsg = gERRORNOEXTENSION
                        bOKToCont = False
                    End If
                Else
                    bOKToCont = True
                End If
            End If

            'check output : better m.b. non-existant
            If bOKToCont Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserErrMsg = gERROROUTDATASETEXISTS
                    bOKToCont = False
                Else
                    'that's fine
                    bOKToCont = True
                End If
            End If

            'clean up the error messages file on disk if it exists
            Dim bSynchOK As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSynchOK = EnvironmentSetup.InitializeEnvironment()

            'send the status message to the log
            If bOKToCont = True Then
                sRecord = gUSERSTATUSSTARTEDFNC
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                'send this specific subset to the core processing function for processing
                Dim apRetSrcLayer As DatasetHandle
                apRetSrcLayer = DistanceSelectors.PolylineCharacteristics(apInDataset, sOutFName, iPrecision, bCalculateFract)
                If Not apRetSrcLayer Is Nothing Then
                    'close the datasets
                    apRetSrcLayer.ActiveLayer.Dispose()
                    apRetSrcLayer.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sRecord = gUSERSTATUSENDEDFNC
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sRecord = gERRORFAILED & sUserErrMsg
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)

                    Return 1
                End If
            Else
                sRecord = gERRORFAILED & sUserErrMsg
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                sRecord = gSBLANKSTRING
                GeneralConstants.WriteToLogFile(sRecord)

                Return 1
            End If

        Catch ex1 As Exception
            Dim sRecord As String

            sRecord = ex1.Message & NativeMethods.GetNewLine()
            GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

            Return 1
        Finally
            'any final cleanup
            ReleaseDataset(apInDataset)
        End Try
    End Function

    ''' <summary>
    ''' Reverses lines by the end point named in sFlipPointLocation, which is passed to the core
    ''' unchanged. Like PolylineZCharacteristics, this command has no feature cap for restricted
    ''' licences. Returns 0 on success, otherwise 1.
    ''' </summary>
    Public Function FlipPolylinesBasedOnPoint(ByVal sInDatasetName As String, ByVal sOutFName As String,
                                              ByVal sFlipPointLocation As String) As Integer
        'This function reverses the direction of a polyline theme based on whether a specific point is at the
        'beginning or end of the line.  No flip is performed if no point with that value or an invalid value

        'I need a logfile name for processing status and error messages
        Dim sLogFName As String = "FlipPolylinesBasedOnPoint.log"
        'open up an error file to report error and status messaages
        Dim sErrorMsgsFName As String = "FlipPolylinesBasedOnPoint.err"
        Dim sInFMeasFName As String = "FromMeas.shp"
        Dim bErrorsLogged As Boolean = False
        Dim bProblemsLogged As Boolean = False
        Dim apInDataset As DatasetHandle = Nothing

        Try
            Dim sUserErrMsg As String = String.Empty
            Dim sRecord As String

            'open up the source dataset, then check it
            apInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If apInDataset Is Nothing Then
                sRecord = gERRORUNABLETOOPENDATASET & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If
            If DatasetKind.GetGeometryType(apInDataset) <> geomPOLYLINE Then
                sRecord = gERRORNOTTARGETGEOMETRY & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, False)
                Return 1
            End If

            'check operation
            Dim bOKToCont As Boolean
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bReported As Boolean = LicenseChecker.ReportLicenseProblem(gsFREEOPERATION)
                sUserErrMsg = gERRORFREEFUNCNOTAVAILABLE
                bOKToCont = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    ' sUserErrMsg is set before the branch, so a missing extension already carries
                    ' its message when bOKToCont turns False.
                    sUserErrMsg = gERRORNOEXTENSION
                    If LicenseState.HasExtension Then
                        bOKToCont = True
                    Else
                        bOKToCont = False
                    End If
                Else
                    bOKToCont = True
                End If
            End If

            'check output : better m.b. non-existant
            If bOKToCont Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserErrMsg = gERROROUTDATASETEXISTS
                    bOKToCont = False
                Else
                    'that's fine
                    bOKToCont = True
                End If
            End If

            'clean up the error messages file on disk if it exists
            Dim bSynchOK As Boolean = EnvironmentSetup.InitializeEnvironment()
            bSynchOK = EnvironmentSetup.InitializeEnvironment()

            'send the status message to the log
            If bOKToCont = True Then
                sRecord = gUSERSTATUSSTARTEDFNC
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                'send this specific subset to the core processing function for processing
                Dim apRetSrcLayer As DatasetHandle
                ' Only the returned layer is disposed below. apInDataset is passed in and not
                ' disposed in this method.
                apRetSrcLayer = DistanceSelectors.FlipPolylinesBasedOnPoint(apInDataset, sOutFName, sFlipPointLocation)
                If Not apRetSrcLayer Is Nothing Then
                    'close the datasets
                    apRetSrcLayer.ActiveLayer.Dispose()
                    ' The layer goes before its dataset, since an OGR layer belongs to its data
                    ' source.
                    apRetSrcLayer.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(True), "", "")
                    sRecord = gUSERSTATUSENDEDFNC
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)
                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sLogFName, sInDatasetName, sOutFName, CStr(False), "", "")
                    sRecord = gERRORFAILED & sUserErrMsg
                    GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                    sRecord = gSBLANKSTRING
                    GeneralConstants.WriteToLogFile(sRecord)

                    Return 1
                End If
            Else
                sRecord = gERRORFAILED & sUserErrMsg
                GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

                sRecord = gSBLANKSTRING
                GeneralConstants.WriteToLogFile(sRecord)

                Return 1
            End If

        Catch ex As Exception
            Dim sRecord As String

            ' Any exception returns 1 with only its message and GetNewLine logged. No DDX record is
            ' written on this path.
            sRecord = ex.Message & NativeMethods.GetNewLine()
            GeneralConstants.WriteToLogFile(sRecord, sLogFName, True)

            Return 1
        Finally
            'any final cleanup
            ReleaseDataset(apInDataset)
        End Try
    End Function
End Class
End Namespace
