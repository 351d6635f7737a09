' Runs overlay operations (intersect, merge, erase, clip) and layer transfers to and from PostGIS
' and GeoPackage as entry points that return 0 on success and 1 on every failure. Each entry point
' follows the same order. It refreshes the license and passes a gate built from a lookup-table sum
' and the license level. It initializes the environment, then hands the real work to
' GeoprocessingTools, DuplicateRemovalTool, PostGisTransfer or FormatConverter. The overlay
' methods first open both named datasets, refuse an output that already exists, record a
' transaction entry and release their inputs in Finally. Messages go through
' GeneralConstants.WriteToLogFile under a log name equal to the method name, and exceptions are
' caught, logged and turned into 1.
Option Strict Off
Option Explicit On

Imports MelroDor.MelroDor
Imports OSGeo.OGR
Imports OSGeo.OSR
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

#Region "Spatial Analyst"


#Region "Overlay"

    ''' <summary>
    ''' Intersects two named datasets into sOutFName and returns 0 only when the chosen tool hands
    ''' back a dataset. An input that cannot be opened, a refused gate, an existing output, a
    ''' Nothing result or an exception all return 1. bForceTopology is the only switch between the
    ''' two tools, and the input's geometry type does not change the path taken.
    ''' </summary>
    Public Function IntersectPolygons(ByVal sInDatasetName As String, ByVal sIntersectDatasetName As String, ByVal sOutFName As String, Optional ByVal bForceTopology As Boolean = True) As Integer
        'Perfroms the polygon intersect of the two datasets
        'MANDATORY: sInDatasetName - input dataset
        'MANDATORY: sIntersectDatasetName - intersect dataset
        'MANDATORY: sOutFName - output dataset
        'bForceTopology - determines if the operation is to be Subject to Topoogy Process

        Dim sFuncName As String = "IntersectPolygons"
        ' The same string is the log name for every WriteToLogFile call in this method and the
        ' first argument of WriteTransactionLogEntry, so every message and the transaction entry
        ' of this call sit under "IntersectPolygons".
        Dim sLogFileName As String = "IntersectPolygons"
        Dim sLogFileTime As String = "IntersectPolygons Time"


        ' Both handles start as Nothing so the Finally block has a defined value to pass to
        ' ReleaseDataset even when a return or exception happens before a dataset was opened.
        Dim pInDataset As DatasetHandle = Nothing
        Dim pIntersectDataset As DatasetHandle = Nothing
        Try

            Dim sErrorString As String
            ' sErrorString holds the reason for a refusal and is appended to msg2 in the failure
            ' line. It stays empty when every gate passes and only the tool itself fails.
            sErrorString = String.Empty

            '1. Check dataset existence
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' A missing input ends the call at once with 1. No transaction entry is recorded
            ' because no operation was attempted, and msg8 is written with False as the third
            ' argument, unlike the progress messages later.
            If pInDataset Is Nothing Then
                Dim sMessage As String = msg8 & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sMessage, sLogFileName, False)
                Return 1
            End If

            ' The second dataset is opened only after the input succeeded. A failure here returns
            ' 1, and the Finally block still releases the input that is already open.
            pIntersectDataset = DatasetHandle.OpenDataset(sIntersectDatasetName, "")
            If pIntersectDataset Is Nothing Then
                Dim sMessage As String = msg8 & NativeMethods.GetNewLine()
                Dim bRes = GeneralConstants.WriteToLogFile(sMessage, sLogFileName, False)
                Return 1
            End If

            '1.5 Get the geometry type
            Dim sGeomType As String = DatasetKind.GetGeometryType(pInDataset)


            '2. Check the license
            LicenseChecker.RefreshLicense()
            Dim qResult As String

            '2.01 Quick Test
            Dim bQuickTest As Boolean
            ' When this sum is not 10, the call is refused whatever the edition. The value
            ' returned by ReportLicenseProblem is replaced by False two lines later, so answering the
            ' message never lets the operation continue.
            If Not ((2 * LookupTables.CountBuffer(5)) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bQuickTest = LicenseChecker.ReportLicenseProblem(msgQuick)
                qResult = msgQuick
                sErrorString = qResult
                bQuickTest = False
            Else
                ' Once the sum check passes there are three outcomes. A full license runs
                ' unrestricted. An extension-only license runs only when both datasets are small
                ' enough. Any other level is refused with msgBasic.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' VB's Or evaluates both counts, and either layer above 100 refuses the
                        ' run. Example: 150 input features and 20 intersect features gives True Or
                        ' False, so msgLimited is recorded and the call returns 1. Counts of 100
                        ' and 100 pass because the test is strictly greater than.
                        If pInDataset.ActiveLayer.GetFeatureCount(1) > 100 Or pIntersectDataset.ActiveLayer.GetFeatureCount(1) > 100 Then
                            qResult = msgLimited
                            sErrorString = qResult
                            bQuickTest = False
                        Else
                            bQuickTest = True
                        End If
                    Else
                        qResult = msgBasic
                        sErrorString = qResult
                        bQuickTest = False
                    End If
                Else
                    bQuickTest = True
                End If
            End If

            ' The existing-output check runs only after the license gate passed, so msgOutExists
            ' replaces sErrorString only then. A refused license keeps its own message.
            If bQuickTest Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    qResult = msgOutExists
                    sErrorString = qResult
                    bQuickTest = False
                Else
                    bQuickTest = True
                End If
            End If

            '3. Set the output properties for existing data sets
            Dim bOut As Boolean
            ' This runs before the branch on bQuickTest, so the environment is initialized on
            ' refused calls as well as permitted ones.
            bOut = EnvironmentSetup.InitializeEnvironment()
            bOut = EnvironmentSetup.InitializeEnvironment()

            '4. Execute operation
            If bQuickTest Then
                'Continue with the Operation
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg3, sLogFileName, True)

                Dim pOperDataset As DatasetHandle
                ' True selects GeoprocessingTools.IntersectWithTopology and False selects
                ' DuplicateRemovalTool.IntersectPolygons. Both receive the open handles and the
                ' output name, and a Nothing result from either is treated below as a failed run.
                If bForceTopology = True Then
                    pOperDataset = GeoprocessingTools.IntersectWithTopology(pInDataset, pIntersectDataset, sOutFName)
                Else
                    pOperDataset = DuplicateRemovalTool.IntersectPolygons(pInDataset, pIntersectDataset, sOutFName)
                End If

                ' The returned layer is disposed before its dataset, and both are released before
                ' the success entries are written, so the output is not held open when the method
                ' returns.
                If pOperDataset IsNot Nothing Then
                    pOperDataset.ActiveLayer.Dispose()
                    pOperDataset.Dataset.Dispose()

                    ' CStr(True) writes the text "True" as the status field, with the intersect
                    ' dataset name as the last argument. The failure branch writes "False" in the
                    ' same position so both outcomes appear in the transaction log.
                    GeneralConstants.WriteTransactionLogEntry(sLogFileName, sInDatasetName, sOutFName, CStr(True), "", sIntersectDatasetName)

                    bRes = GeneralConstants.WriteToLogFile(msg4, sLogFileName, True)
                    ' Each path that reaches the operation stage follows its result message with
                    ' this call using an empty message and an empty log name.
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    ' A Nothing result is still recorded as a transaction, with status "False",
                    ' before the failure line is written.
                    GeneralConstants.WriteTransactionLogEntry(sLogFileName, sInDatasetName, sOutFName, CStr(False), "", sIntersectDatasetName)
                    bRes = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                ' Refusals arrive here with sErrorString holding msgQuick, msgLimited, msgBasic or
                ' msgOutExists, so the failure line reads msg2 followed by that reason.
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                bRes = GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch ex As Exception
            ' An exception from opening, feature counting or the tools is caught here. Its message
            ' is logged under this method's log name and the call returns 1, without a transaction
            ' entry or the closing empty entry.
            Dim bRes As Boolean = GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sLogFileName, True)
            Return 1
        Finally
            ' This runs on every exit, including the early returns, so both inputs are released.
            ' The output dataset was already disposed on success and is not touched here.
            ReleaseDataset(pInDataset)
            ReleaseDataset(pIntersectDataset)
        End Try
    End Function

    ''' <summary>
    ''' Merges two datasets into sOutFName through DuplicateRemovalTool.MergeLayers and returns 0
    ''' only when that call yields a dataset. The gate matches IntersectPolygons exactly, including
    ''' the 100-feature limit per input under an extension license. bAllAttributes is passed
    ''' through, and the two empty strings and True after it are fixed for every call.
    ''' </summary>
    Public Function MergeLayers(ByVal sInDatasetName As String, ByVal sMergeDatasetName As String, ByVal sOutFName As String, Optional ByVal bAllAttributes As Boolean = True) As Integer
        'Performs the Merge of the two datasets
        'MANDATORY: sInDatasetName - input dataset
        'MANDATORY: sMergeDatasetName - merge dataset
        'MANDATORY: sOutFName - output dataset
        'bAllAttributes - determines if the operation is to use All the Attributes
        Dim sFuncName As String = "MergeLayers"
        ' Log name and transaction key for this call. Changing it moves all of this method's log
        ' lines and transaction entries to another name.
        Dim sLogFileName As String = "MergeLayers"
        Dim sLogFileTime As String = "MergeLayers Time"


        Dim pInDataset As DatasetHandle = Nothing
        Dim pMrgDataset As DatasetHandle = Nothing
        Try

            Dim sErrorString As String
            sErrorString = String.Empty

            '1. Check dataset existence
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                Dim sMessage As String = msg8 & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sMessage, sLogFileName, False)
                Return 1
            End If

            ' The merge dataset is checked only after the input opened. Either failure returns 1
            ' with msg8, and the Finally block releases whatever was opened.
            pMrgDataset = DatasetHandle.OpenDataset(sMergeDatasetName, "")
            If pMrgDataset Is Nothing Then
                Dim sMessage As String = msg8 & NativeMethods.GetNewLine()
                Dim bRes = GeneralConstants.WriteToLogFile(sMessage, sLogFileName, False)
                Return 1
            End If

            '1.5 Get the geometry type
            Dim sGeomType As String = DatasetKind.GetGeometryType(pInDataset)


            '2. Check the license
            LicenseChecker.RefreshLicense()
            Dim qResult As String

            '2.01 Quick Test
            Dim bQuickTest As Boolean
            If Not ((2 * LookupTables.CountBuffer(5)) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bQuickTest = LicenseChecker.ReportLicenseProblem(msgQuick)
                qResult = msgQuick
                sErrorString = qResult
                bQuickTest = False
            Else
                ' As in the intersect, only a full license runs without limits, and an
                ' extension-only license depends on the feature counts below.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Either dataset above 100 features refuses the merge under an extension
                        ' license. For example, 101 and 0 features is refused, while 100 and 100
                        ' runs.
                        If pInDataset.ActiveLayer.GetFeatureCount(1) > 100 Or pMrgDataset.ActiveLayer.GetFeatureCount(1) > 100 Then
                            qResult = msgLimited
                            sErrorString = qResult
                            bQuickTest = False
                        Else
                            bQuickTest = True
                        End If
                    Else
                        qResult = msgBasic
                        sErrorString = qResult
                        bQuickTest = False
                    End If
                Else
                    bQuickTest = True
                End If
            End If

            If bQuickTest Then
                ' An existing output stops the merge only when the license checks passed, and
                ' msgOutExists then becomes the logged reason.
                If DatasetHandle.OutputExists(sOutFName) Then
                    qResult = msgOutExists
                    sErrorString = qResult
                    bQuickTest = False
                Else
                    bQuickTest = True
                End If
            End If

            '3. Set the output properties for existing data sets
            Dim bOut As Boolean
            bOut = EnvironmentSetup.InitializeEnvironment()
            bOut = EnvironmentSetup.InitializeEnvironment()

            '4. Execute operation
            If bQuickTest Then
                'Continue with the Operation
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg3, sLogFileName, True)

                Dim pOperDataset As DatasetHandle
                ' There is no topology or geometry-type choice here, so every permitted merge goes
                ' through this single call whatever the input geometry is.
                pOperDataset = DuplicateRemovalTool.MergeLayers(pInDataset, pMrgDataset, sOutFName, bAllAttributes, "", "", True)


                ' Any dataset returned counts as success. Its layer and dataset are disposed
                ' before logging so the output is not left open.
                If pOperDataset IsNot Nothing Then
                    pOperDataset.ActiveLayer.Dispose()
                    pOperDataset.Dataset.Dispose()

                    ' The merge dataset name fills the last argument of the transaction entry, the
                    ' same slot the other overlays use for their second dataset.
                    GeneralConstants.WriteTransactionLogEntry(sLogFileName, sInDatasetName, sOutFName, CStr(True), "", sMergeDatasetName)

                    bRes = GeneralConstants.WriteToLogFile(msg4, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sLogFileName, sInDatasetName, sOutFName, CStr(False), "", sMergeDatasetName)
                    bRes = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                ' Refused merges log msg2 with the gate's reason and return 1 without touching the
                ' output name.
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                bRes = GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions are logged by message only and mapped to 1, and the Finally block below
            ' still releases both inputs.
            Dim bRes As Boolean = GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sLogFileName, True)
            Return 1
        Finally
            ' Runs on every exit, so both opened inputs are released even after an early return or
            ' an exception.
            ReleaseDataset(pInDataset)
            ReleaseDataset(pMrgDataset)
        End Try
    End Function

    ''' <summary>
    ''' Erases one dataset's area from another into sOutFName. The input's geometry type string
    ''' picks the tool. Its gate differs from intersect and merge: an extension-only license passes
    ''' with no feature-count limit. It returns 0 only when a dataset comes back.
    ''' </summary>
    Public Function EraseSingle(ByVal sInDatasetName As String, ByVal sEraseDatasetName As String, ByVal sOutFName As String, Optional ByVal bForceTopology As Boolean = True) As Integer
        'Perfroms Erase  between two datasets
        'MANDATORY: sInDatasetName - input dataset
        'MANDATORY: sEraseDatasetName - erase dataset
        'MANDATORY: sOutFName - output dataset
        'bForceTopology - determines if the operation is to be Subject to Topoogy Process

        Dim sFuncName As String = "EraseSingle"
        ' Log name and first transaction argument for every entry this call writes.
        Dim sLogFileName As String = "EraseSingle"
        Dim sLogFileTime As String = "EraseSingle Time"


        Dim pInDataset As DatasetHandle = Nothing
        Dim pEraseDataset As DatasetHandle = Nothing
        Try

            Dim sErrorString As String
            sErrorString = String.Empty

            '1. Check dataset existence
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                Dim sMessage As String = msg8 & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sMessage, sLogFileName, False)
                Return 1
            End If

            ' The erase dataset is opened only after the input. A failure returns 1 and the
            ' Finally block releases the input.
            pEraseDataset = DatasetHandle.OpenDataset(sEraseDatasetName, "")
            If pEraseDataset Is Nothing Then
                Dim sMessage As String = msg8 & NativeMethods.GetNewLine()
                Dim bRes = GeneralConstants.WriteToLogFile(sMessage, sLogFileName, False)
                Return 1
            End If

            '1.5 Get the geometry type
            Dim sGeomType As String = DatasetKind.GetGeometryType(pInDataset)

            '2. Check the license
            LicenseChecker.RefreshLicense()
            Dim qResult As String

            '2.01 Quick Test
            Dim bQuickTest As Boolean
            If Not ((2 * LookupTables.CountBuffer(5)) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bQuickTest = LicenseChecker.ReportLicenseProblem(msgQuick)
                qResult = msgQuick
                sErrorString = qResult
                bQuickTest = False
            Else
                ' When the license is not full, msgBasic is stored before the extension test and
                ' stays in sErrorString even when the extension lets the run continue. For
                ' example, with an extension present and a tool that returns Nothing, the failure
                ' line reads msg2 followed by msgBasic.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    qResult = msgBasic
                    sErrorString = qResult
                    If LicenseState.HasExtension Then
                        bQuickTest = True
                    Else
                        bQuickTest = False
                    End If
                Else
                    bQuickTest = True
                End If
            End If

            ' As in the other overlays, the output-name check runs only for calls the license gate
            ' allowed.
            If bQuickTest Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    qResult = msgOutExists
                    sErrorString = qResult
                    bQuickTest = False
                Else
                    bQuickTest = True
                End If
            End If

            '3. Set the output properties for existing data sets
            Dim bOut As Boolean
            ' Runs for both permitted and refused calls, ahead of the bQuickTest branch.
            bOut = EnvironmentSetup.InitializeEnvironment()
            bOut = EnvironmentSetup.InitializeEnvironment()

            '4. Execute operation
            If bQuickTest Then
                'Continue with the Operation
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg3, sLogFileName, True)

                Dim pOperDataset As DatasetHandle
                ' The comparisons are exact and case-sensitive under VB's default binary compare.
                ' "Polygon" honours bForceTopology, and "LineString" always takes the topology
                ' eraser whatever bForceTopology says. Every other value, for example
                ' "MultiPolygon" or "Point", goes to OverlayLines with False as its fourth
                ' argument, the same argument ClipSingle sets to True.
                If sGeomType = "Polygon" Then
                    If bForceTopology = True Then
                        pOperDataset = GeoprocessingTools.ErasePolygonsWithTopology(pInDataset, pEraseDataset, sOutFName)
                    Else
                        ' The non-topology polygon erase receives the method name and gs13821, the
                        ' same pair the fallback OverlayLines call receives, with False as its
                        ' last argument.
                        pOperDataset = DuplicateRemovalTool.ErasePolygons(pInDataset, pEraseDataset, sOutFName, sFuncName, gs13821, False)
                    End If
                ElseIf sGeomType = "LineString" Then
                    ' Line inputs ignore bForceTopology, so passing False still runs the topology
                    ' version here.
                    pOperDataset = GeoprocessingTools.EraseLinesWithTopology(pInDataset, pEraseDataset, sOutFName)
                Else
                    pOperDataset = DuplicateRemovalTool.OverlayLines(pInDataset, pEraseDataset, sOutFName, False, sFuncName, gs13821)
                End If


                ' Whichever tool ran, a returned dataset means success. Its layer and dataset are
                ' disposed before logging.
                If pOperDataset IsNot Nothing Then
                    pOperDataset.ActiveLayer.Dispose()
                    pOperDataset.Dataset.Dispose()

                    ' The transaction entry records the erase dataset in the last argument and
                    ' "True" as the status text.
                    GeneralConstants.WriteTransactionLogEntry(sLogFileName, sInDatasetName, sOutFName, CStr(True), "", sEraseDatasetName)

                    bRes = GeneralConstants.WriteToLogFile(msg4, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    ' A Nothing result still produces a transaction entry with status "False"
                    ' before the failure line.
                    GeneralConstants.WriteTransactionLogEntry(sLogFileName, sInDatasetName, sOutFName, CStr(False), "", sEraseDatasetName)
                    bRes = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                ' Refused erases log msg2 with the stored reason, which may be msgQuick, msgBasic
                ' or msgOutExists.
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                bRes = GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions from any tool are logged by message and mapped to 1 without a transaction
            ' entry.
            Dim bRes As Boolean = GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sLogFileName, True)
            Return 1
        Finally
            ' Both inputs are released on every exit path.
            ReleaseDataset(pInDataset)
            ReleaseDataset(pEraseDataset)
        End Try
    End Function

    ''' <summary>
    ''' Clips one dataset by another into sOutFName. The gate and dispatch mirror EraseSingle: a
    ''' full or extension license runs with no feature limit, and the input's geometry type picks
    ''' the tool. The differences are the clip tools, gs3122 instead of gs13821, and True instead of
    ''' False for OverlayLines.
    ''' </summary>
    Public Function ClipSingle(ByVal sInDatasetName As String, ByVal sClipDatasetName As String, ByVal sOutFName As String, Optional ByVal bForceTopology As Boolean = True) As Integer
        'Performs the Clip of the single dataset against other dataset
        'MANDATORY: sInDatasetName - the dataset to be clipped
        'MANDATORY: sClipDatasetName - the clip dataset
        'MANDATORY: sOutFName - output datasets
        'MANDATORY: bForceTopology - determines if the operation is to be Subject to Topoogy Process

        Dim sFuncName As String = "ClipSingle"
        ' Log name and transaction key for this call.
        Dim sLogFileName As String = "ClipSingle"
        Dim sLogFileTime As String = "ClipSingle Time"


        Dim pInDataset As DatasetHandle = Nothing
        Dim pClipDataset As DatasetHandle = Nothing
        Try

            Dim sErrorString As String
            sErrorString = String.Empty


            '1. Check dataset existence
            pInDataset = DatasetHandle.OpenDataset(sInDatasetName, "")
            If pInDataset Is Nothing Then
                Dim sMessage As String = msg8 & NativeMethods.GetNewLine()
                GeneralConstants.WriteToLogFile(sMessage, sLogFileName, False)
                Return 1
            End If

            ' Opened only after the input succeeded. Either failure returns 1 with msg8.
            pClipDataset = DatasetHandle.OpenDataset(sClipDatasetName, "")
            If pClipDataset Is Nothing Then
                Dim sMessage As String = msg8 & NativeMethods.GetNewLine()
                Dim bRes = GeneralConstants.WriteToLogFile(sMessage, sLogFileName, False)
                Return 1
            End If

            '1.5 Get the geometry type
            Dim sGeomType As String = DatasetKind.GetGeometryType(pInDataset)

            '2. Check the license
            LicenseChecker.RefreshLicense()
            Dim qResult As String

            '2.01 Quick Test
            Dim bQuickTest As Boolean
            If Not ((2 * LookupTables.CountBuffer(5)) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bQuickTest = LicenseChecker.ReportLicenseProblem(msgQuick)
                qResult = msgQuick
                sErrorString = qResult
                bQuickTest = False
            Else
                ' As in EraseSingle, msgBasic is stored before the extension test, so a permitted
                ' extension run that later fails logs msg2 followed by msgBasic.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    qResult = msgBasic
                    sErrorString = qResult
                    If LicenseState.HasExtension Then
                        bQuickTest = True
                    Else
                        bQuickTest = False
                    End If
                Else
                    bQuickTest = True
                End If
            End If

            ' An existing output refuses the clip only after the license passed.
            If bQuickTest Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    qResult = msgOutExists
                    sErrorString = qResult
                    bQuickTest = False
                Else
                    bQuickTest = True
                End If
            End If

            '3. Set the output properties for existing data sets
            Dim bOut As Boolean
            bOut = EnvironmentSetup.InitializeEnvironment()
            bOut = EnvironmentSetup.InitializeEnvironment()

            '4. Execute operation
            If bQuickTest Then
                'Continue with the Operation
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg3, sLogFileName, True)

                Dim pOperDataset As DatasetHandle
                ' "Polygon" is the only value for which bForceTopology matters. The comparison is
                ' exact, so "polygon" or "MultiPolygon" falls to the final branch.
                If sGeomType = "Polygon" Then
                    If bForceTopology = True Then
                        pOperDataset = GeoprocessingTools.ClipPolygonsWithTopology(pInDataset, pClipDataset, sOutFName)
                    Else
                        pOperDataset = DuplicateRemovalTool.ClipPolygons(pInDataset, pClipDataset, sOutFName, sFuncName, gs3122, False)
                    End If
                ElseIf sGeomType = "LineString" Then
                    ' Line inputs always go through the topology clipper whatever bForceTopology
                    ' says.
                    pOperDataset = GeoprocessingTools.ClipLinesWithTopology(pInDataset, pClipDataset, sOutFName)
                Else
                    ' Every other geometry type is handled by OverlayLines with True as its fourth
                    ' argument. EraseSingle passes False in the same position.
                    pOperDataset = DuplicateRemovalTool.OverlayLines(pInDataset, pClipDataset, sOutFName, True, sFuncName, gs3122)
                End If

                ' A returned dataset means success. It is disposed before the log and transaction
                ' entries are written.
                If pOperDataset IsNot Nothing Then
                    pOperDataset.ActiveLayer.Dispose()
                    pOperDataset.Dataset.Dispose()


                    ' Records the clip dataset as the last argument and "True" as the status text.
                    GeneralConstants.WriteTransactionLogEntry(sLogFileName, sInDatasetName, sOutFName, CStr(True), "", sClipDatasetName)
                    bRes = GeneralConstants.WriteToLogFile(msg4, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    ' A failed tool still leaves a transaction entry with status "False".
                    GeneralConstants.WriteTransactionLogEntry(sLogFileName, sInDatasetName, sOutFName, CStr(False), "", sClipDatasetName)
                    bRes = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                ' Refused clips log msg2 with the stored reason and return 1.
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                bRes = GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If
        Catch ex As Exception
            ' Exceptions become 1 after their message is logged.
            Dim bRes As Boolean = GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sLogFileName, True)
            Return 1
        Finally
            ' Releases both opened inputs on every exit path.
            ReleaseDataset(pInDataset)
            ReleaseDataset(pClipDataset)
        End Try
    End Function


#End Region

#Region "Conversion"

#Region "PostGIS"

    ''' <summary>
    ''' Deletes the listed layers from a PostGIS database. There is no dataset to open and no
    ''' existing-output check. Only a full license passes, so an extension-only license is refused
    ''' with msgBasic. The connection values go unchanged to PostGisTransfer.DeleteLayers, and its
    ''' Boolean result decides between 0 and 1.
    ''' </summary>
    Public Function DeletePostGISLayers(ByVal sDatabaseServer As String, ByVal sDatabaseName As String, ByVal sInLayerList As String, ByVal sPort As String, ByVal sUserName As String, ByVal sPass As String) As Integer
        Dim sFuncName As String = "DeletePostGISLayers"
        Dim sLogFileName As String = "DeletePostGISLayers"
        Dim sLogFileTime As String = "DeletePostGISLayers Time"

        ' No handles are opened in this method, so the Finally block has nothing to release.
        Try

            Dim sErrorString As String
            sErrorString = String.Empty

            '2. Check the license
            LicenseChecker.RefreshLicense()
            Dim qResult As String

            '2.01 Quick Test
            Dim bQuickTest As Boolean
            If Not ((2 * LookupTables.CountBuffer(5)) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bQuickTest = LicenseChecker.ReportLicenseProblem(msgQuick)
                qResult = msgQuick
                sErrorString = qResult
                bQuickTest = False
            Else
                ' This gate is stricter than the overlay gates: LicenseState.HasExtension is not
                ' consulted, so any license that is not full is refused.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    qResult = msgBasic
                    sErrorString = qResult
                    bQuickTest = False
                Else
                    bQuickTest = True
                End If
            End If


            '3. Set the output properties for existing data sets
            Dim bOut As Boolean
            ' The environment is initialized before the bQuickTest branch, including for refused
            ' calls.
            bOut = EnvironmentSetup.InitializeEnvironment()
            bOut = EnvironmentSetup.InitializeEnvironment()

            '4. Execute operation
            If bQuickTest Then
                'Continue with the Operation
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg3, sLogFileName, True)

                ' sInLayerList arrives as one string and UpdateRuleParser.SplitList turns it into
                ' layer names. The split rule lives in that method, and an empty result is passed
                ' on without a check here.
                Dim pLayerList As List(Of String) = UpdateRuleParser.SplitList(sInLayerList)
                Dim bOper As Boolean = PostGisTransfer.DeleteLayers(sDatabaseServer, sDatabaseName, pLayerList, sPort, sUserName, sPass)


                ' Success depends only on the Boolean from DeleteLayers, and no transaction entry
                ' is written for database operations.
                If bOper = True Then
                    bRes = GeneralConstants.WriteToLogFile(msg4, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    bRes = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                ' A refused call logs msg2 with msgQuick or msgBasic and returns 1 without
                ' contacting the database.
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                bRes = GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions, including any raised by the database layer, are logged by message and
            ' mapped to 1.
            Dim bRes As Boolean = GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sLogFileName, True)
            Return 1
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Exports the listed layers into a PostGIS database under the same full-license-only gate as
    ''' DeletePostGISLayers. The layer list is the first parameter here, while the delete and import
    ''' methods take server and database first, so callers must match each signature.
    ''' </summary>
    Public Function ExportLayersToPostGIS(ByVal sInLayerList As String, ByVal sDatabaseServer As String, ByVal sDatabaseName As String, ByVal sPort As String, ByVal sUserName As String, ByVal sPass As String) As Integer
        Dim sFuncName As String = "ExportLayersToPostGIS"
        Dim sLogFileName As String = "ExportLayersToPostGIS"
        Dim sLogFileTime As String = "ExportLayersToPostGIS Time"

        Try

            Dim sErrorString As String
            sErrorString = String.Empty

            '2. Check the license
            LicenseChecker.RefreshLicense()
            Dim qResult As String

            '2.01 Quick Test
            Dim bQuickTest As Boolean
            If Not ((2 * LookupTables.CountBuffer(5)) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bQuickTest = LicenseChecker.ReportLicenseProblem(msgQuick)
                qResult = msgQuick
                sErrorString = qResult
                bQuickTest = False
            Else
                ' A full license is required, and an extension-only license is refused with
                ' msgBasic.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    qResult = msgBasic
                    sErrorString = qResult
                    bQuickTest = False
                Else
                    bQuickTest = True
                End If
            End If


            '3. Set the output properties for existing data sets
            Dim bOut As Boolean
            bOut = EnvironmentSetup.InitializeEnvironment()
            bOut = EnvironmentSetup.InitializeEnvironment()

            '4. Execute operation
            If bQuickTest Then
                'Continue with the Operation
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg3, sLogFileName, True)

                ' The layer names come from splitting sInLayerList with
                ' UpdateRuleParser.SplitList.
                Dim pLayerList As List(Of String) = UpdateRuleParser.SplitList(sInLayerList)
                ' ExportLayers takes the layer list first, unlike DeleteLayers and ImportLayers,
                ' so keep this argument order when editing.
                Dim bOper As Boolean = PostGisTransfer.ExportLayers(pLayerList, sDatabaseServer, sDatabaseName, sPort, sUserName, sPass)


                ' Success is decided only by the Boolean from ExportLayers.
                If bOper = True Then
                    bRes = GeneralConstants.WriteToLogFile(msg4, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    bRes = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                ' A refused export logs msg2 with the stored reason and returns 1.
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                bRes = GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions are logged by message and turned into 1.
            Dim bRes As Boolean = GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sLogFileName, True)
            Return 1
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Imports the listed PostGIS layers into sOutWorkspaceName through
    ''' PostGisTransfer.ImportLayers, under the same full-license-only gate. It returns 0 only when
    ''' that call reports True.
    ''' </summary>
    Public Function ImportPostGISLayers(ByVal sDatabaseServer As String, ByVal sDatabaseName As String, ByVal sInLayerList As String, ByVal sOutWorkspaceName As String, ByVal sPort As String, ByVal sUserName As String, ByVal sPass As String) As Integer
        Dim sFuncName As String = "ImportPostGISLayers"
        Dim sLogFileName As String = "ImportPostGISLayers"
        Dim sLogFileTime As String = "ImportPostGISLayers Time"

        Try

            Dim sErrorString As String
            sErrorString = String.Empty

            '2. Check the license
            LicenseChecker.RefreshLicense()
            Dim qResult As String

            '2.01 Quick Test
            Dim bQuickTest As Boolean
            If Not ((2 * LookupTables.CountBuffer(5)) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bQuickTest = LicenseChecker.ReportLicenseProblem(msgQuick)
                qResult = msgQuick
                sErrorString = qResult
                bQuickTest = False
            Else
                ' As in the other transfer methods, only a full license lets the import run.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    qResult = msgBasic
                    sErrorString = qResult
                    bQuickTest = False
                Else
                    bQuickTest = True
                End If
            End If


            '3. Set the output properties for existing data sets
            Dim bOut As Boolean
            bOut = EnvironmentSetup.InitializeEnvironment()
            bOut = EnvironmentSetup.InitializeEnvironment()

            '4. Execute operation
            If bQuickTest Then
                'Continue with the Operation
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg3, sLogFileName, True)

                ' SplitList turns the comma-free form of nothing here; the whole split rule is in
                ' UpdateRuleParser, and the result goes straight to the import.
                Dim pLayerList As List(Of String) = UpdateRuleParser.SplitList(sInLayerList)
                ' The workspace name sits between the layer list and the port, and the other
                ' connection values are passed through unchanged.
                Dim bOper As Boolean = PostGisTransfer.ImportLayers(sDatabaseServer, sDatabaseName, pLayerList, sOutWorkspaceName, sPort, sUserName, sPass)


                ' No transaction entry is written, so the log lines are the only record of the
                ' outcome.
                If bOper = True Then
                    bRes = GeneralConstants.WriteToLogFile(msg4, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    bRes = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                ' A refused import logs msg2 with msgQuick or msgBasic and returns 1.
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                bRes = GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions are logged by message and mapped to 1.
            Dim bRes As Boolean = GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sLogFileName, True)
            Return 1
        Finally

        End Try
    End Function

#End Region

#Region "Open Source"

    ''' <summary>
    ''' Writes the named datasets into the single GeoPackage file sOutFileName through
    ''' FormatConverter.ExportToGeoPackage, under the full-license-only gate. It refuses an empty
    ''' name list before converting and returns 0 only when the converter reports True.
    ''' </summary>
    Public Function ExportToGeoPackage(ByVal sInDatasetNames As String, ByVal sOutFileName As String) As Integer
        Dim sFuncName As String = "ExportToGeoPackage"
        Dim sLogFileName As String = "ExportToGeoPackage"
        Dim sLogFileTime As String = "ExportToGeoPackage Time"

        Try

            Dim sErrorString As String
            sErrorString = String.Empty

            '2. Check the license
            LicenseChecker.RefreshLicense()
            Dim qResult As String

            '2.01 Quick Test
            Dim bQuickTest As Boolean
            If Not ((2 * LookupTables.CountBuffer(5)) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bQuickTest = LicenseChecker.ReportLicenseProblem(msgQuick)
                qResult = msgQuick
                sErrorString = qResult
                bQuickTest = False
            Else
                ' Only a full license passes, and an extension-only license is refused with
                ' msgBasic.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    qResult = msgBasic
                    sErrorString = qResult
                    bQuickTest = False
                Else
                    bQuickTest = True
                End If
            End If


            '3. Set the output properties for existing data sets
            Dim bOut As Boolean
            bOut = EnvironmentSetup.InitializeEnvironment()
            bOut = EnvironmentSetup.InitializeEnvironment()

            '4. Execute operation
            If bQuickTest Then
                'Continue with the Operation
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg3, sLogFileName, True)

                ' The comma or other separator handling belongs to UpdateRuleParser.SplitList, and
                ' the list length is checked next.
                Dim pDatasetNames As List(Of String) = UpdateRuleParser.SplitList(sInDatasetNames)

                ' An empty list returns 1 before FormatConverter is called. gs60242 is written
                ' with False as the third argument in place of the msg2 failure line. Example: if
                ' SplitList yields no entries for the given string, no file is written.
                If pDatasetNames.Count = 0 Then
                    bRes = GeneralConstants.WriteToLogFile(gs60242 & NativeMethods.GetNewLine(), sLogFileName, False)
                    Return 1
                End If

                ' The converter receives the whole list and the output path, and its Boolean alone
                ' decides between 0 and 1.
                Dim bOper As Boolean = FormatConverter.ExportToGeoPackage(pDatasetNames, sOutFileName)
                If bOper = True Then
                    bRes = GeneralConstants.WriteToLogFile(msg4, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    bRes = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                ' Refusals log msg2 with the stored reason and return 1.
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                bRes = GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions are logged by message and mapped to 1.
            Dim bRes As Boolean = GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sLogFileName, True)
            Return 1
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Imports layers from the GeoPackage file sInFileName into sOutWorkspaceName. The file is
    ''' opened here as an OGR DataSource and disposed in Finally. A blank sInLayerList passes
    ''' Nothing as the layer list to FormatConverter.ImportLayers. The method returns 0 only when
    ''' the import reports True.
    ''' </summary>
    Public Function ImportFromGeoPackage(ByVal sInFileName As String, ByVal sOutWorkspaceName As String, Optional ByVal sInLayerList As String = "") As Integer
        Dim sFuncName As String = "ImportFromGeoPackage"
        Dim sLogFileName As String = "ImportFromGeoPackage"
        Dim sLogFileTime As String = "ImportFromGeoPackage Time"

        ' Declared outside the Try so the Finally block can dispose the data source on every exit.
        Dim pinDataSource As DataSource = Nothing
        Try

            Dim sErrorString As String
            sErrorString = String.Empty

            '2. Check the license
            LicenseChecker.RefreshLicense()
            Dim qResult As String

            '2.01 Quick Test
            Dim bQuickTest As Boolean
            If Not ((2 * LookupTables.CountBuffer(5)) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bQuickTest = LicenseChecker.ReportLicenseProblem(msgQuick)
                qResult = msgQuick
                sErrorString = qResult
                bQuickTest = False
            Else
                ' Same full-license-only gate as the other conversion methods.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    qResult = msgBasic
                    sErrorString = qResult
                    bQuickTest = False
                Else
                    bQuickTest = True
                End If
            End If


            '3. Set the output properties for existing data sets
            Dim bOut As Boolean
            bOut = EnvironmentSetup.InitializeEnvironment()
            bOut = EnvironmentSetup.InitializeEnvironment()

            '4. Execute operation
            If bQuickTest Then
                'Continue with the Operation
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg3, sLogFileName, True)

                ' bOper starts False so a file that cannot be opened falls through to the failure
                ' branch and returns 1 without raising.
                Dim bOper As Boolean = False

                ' The data source is opened only after the gate passed, so a refused call never
                ' touches the file.
                pinDataSource = FormatConverter.OpenDataSource(sInFileName)
                Dim pLayerList As List(Of String) = Nothing
                If (pinDataSource IsNot Nothing) Then
                    ' VB's Trim returns an empty string for Nothing, and a string of only spaces
                    ' trims to empty. In both cases pLayerList stays Nothing. Example: "  " leaves
                    ' Nothing, while "roads" is split by SplitList into a list.
                    If Trim(sInLayerList).Length > 0 Then
                        pLayerList = UpdateRuleParser.SplitList(sInLayerList)
                    End If
                    ' The open data source, the workspace name and the possibly Nothing layer list
                    ' all go to ImportLayers, whose Boolean becomes bOper.
                    bOper = FormatConverter.ImportLayers(pinDataSource, sOutWorkspaceName, pLayerList)
                End If

                ' A True result is the only success path, and a file that failed to open arrives
                ' here as False.
                If bOper = True Then
                    bRes = GeneralConstants.WriteToLogFile(msg4, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 0
                Else
                    bRes = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                    bRes = GeneralConstants.WriteToLogFile("", "", False)
                    Return 1
                End If
            Else
                ' Refused imports log msg2 with msgQuick or msgBasic, and no data source was
                ' opened for them.
                Dim bRes As Boolean = GeneralConstants.WriteToLogFile(msg2 & sErrorString, sLogFileName, True)
                bRes = GeneralConstants.WriteToLogFile("", "", False)
                Return 1
            End If

        Catch ex As Exception
            ' Exceptions from opening or importing are logged by message and mapped to 1, and the
            ' Finally block still disposes any open data source.
            Dim bRes As Boolean = GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetNewLine(), sLogFileName, True)
            Return 1
        Finally
            ' Disposes the data source on every exit, including a failed import or an exception.
            ' When the open returned Nothing there is nothing to dispose.
            If pinDataSource IsNot Nothing Then pinDataSource.Dispose()
        End Try
    End Function

#End Region

#End Region


#End Region

End Class
End Namespace
