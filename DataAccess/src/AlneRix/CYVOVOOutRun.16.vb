' Wraps several geometry conversions as public entry points: multipoints to polylines or points,
' polylines to multipoints or points, points to polylines, polygons or multipoints, and splitting
' multipart features. Each method takes an input dataset name and an output name, and returns 0 on
' success or 1 on any failure. Every method runs the same pipeline: open the input through
' DatasetHandle, reject the wrong geometry type, evaluate the licence state, refuse an output that
' already exists, initialise the environment, then pass the open handle to a GeometryConverter or
' StateCopyModule routine. The input handle is released in each Finally block. The output handle
' is disposed, layer first, inside the success branch.
Option Strict Off
Option Explicit On

Imports MelroDor.ETGlobals
Imports MelroDor.ETMISC
Imports MelroDor.ETSpatialTools
Imports MelroDor.TorvaRiaWareTypes
Imports MelroDor.ETImportExport
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

#Region "Converts"
	'
	''' <summary> Convert Multipoints to Polylines
	''' </summary>
	''' <param name="sInDatasetName">(input) Name of input dataset to be converted</param>
	''' <param name="sOutFName">(input) Output File Name</param>
	''' <param name="bKeepZ">(input) Whether to keep Z attribute and field</param>
	''' <param name="bKeepM">(input) Whether to keep M attribute and field</param>
	Public Function MultipointsToPolylines(ByVal sInDatasetName As String, ByVal sOutFName As String, Optional ByVal bKeepZ As Boolean = False, Optional ByVal bKeepM As Boolean = False) As Integer
		' The name is prefixed to every log line written by this method. bCanUseSHP collects the
		' licence and existing-output checks into one go/no-go flag, and lRet is the value
		' returned after the Try block.
		Dim sPROC_NAME As String = "MultipointsToPolylines: "
		Dim bCanUseSHP As Boolean = False
		Dim sMsg As String
		Dim lRet As Integer
		Dim ipInDst As DatasetHandle = Nothing
		Dim ipOutDst As DatasetHandle = Nothing
		Dim sErrMsg As String = String.Empty

		Try
			' Opens the input by name with an empty second argument. A Nothing result logs
			' LOC_GEN036 and returns 1. Because that Return sits inside Try, the Finally block
			' still runs ReleaseDataset, here on a Nothing handle.
			ipInDst = DatasetHandle.OpenDataset(sInDatasetName, "")
			If ipInDst Is Nothing Then
				sMsg = LOC_GEN036 & NativeMethods.GetNewLine()
				Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
				Return 1
			End If
			' Only multipoint input goes further. Any other geometry logs its own message and
			' returns 1 before the licence is refreshed or reported.
			If DatasetKind.GetDatasetType(ipInDst) <> GEO_MULTIPOINTS Then ' Only accept multipoints
				sMsg = LOC_GEN052 & NativeMethods.GetNewLine()
				Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
				Return 1
			End If

			' Check whether the tool is licensed
			Call LicenseChecker.RefreshLicense()
			' The refreshed counts must satisfy 2 * CountBuffer(5) + CountBuffer(2) +
			' CountBuffer(9) = 10 exactly. For example, counts 4, 1 and 1 give 8 + 1 + 1 = 10 and
			' pass, while 4, 1 and 2 give 11 and fail. A failing sum reports a licence problem and
			' leaves the flag False, so the method ends on the refusal branch with 1.
			If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
				Call LicenseChecker.ReportLicenseProblem("")
				sErrMsg = ""
				bCanUseSHP = False
			Else
				' Once the sum holds, a full licence level allows the conversion outright, and a
				' lesser level allows it only when HasExtension is set. So full gives True, lesser
				' with the extension gives True, and lesser without it gives False.
				If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
					sErrMsg = ""
					If LicenseState.HasExtension Then bCanUseSHP = True Else bCanUseSHP = False
				Else
					bCanUseSHP = True
				End If
			End If

			If bCanUseSHP Then
				' The method refuses to overwrite. When an output of that name already exists, the
				' flag drops to False and the converter is never called. The check runs only when
				' the licence already allowed the work, so a licence refusal never probes the
				' output path.
				If DatasetHandle.OutputExists(sOutFName) Then ' DON'T use coordinate system
					sErrMsg = ""
					bCanUseSHP = False
				Else
					bCanUseSHP = True
				End If
			End If

			' This setup runs after every check and whatever the flag says. Licence and
			' existing-output refusals therefore still reach it; only the open and type failures,
			' which returned earlier, skip it.
			Call EnvironmentSetup.InitializeEnvironment()
			Call EnvironmentSetup.InitializeEnvironment()
            If bCanUseSHP Then
                sMsg = LOC_GEN037
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                ' Builds polylines in the format given by GEO_ESRI_SHAPEFILE, keeping Z and M only
                ' when the caller asked (both default to False). A Nothing result counts as a
                ' failed conversion.
                ipOutDst = GeometryConverter.MultipointsToPolylines(ipInDst, sOutFName, GEO_ESRI_SHAPEFILE, bKeepZ, bKeepM)
                ' On success the output layer is disposed before its dataset. Then a success
                ' transaction entry is written, two closing log lines follow, and 0 is returned.
                If ipOutDst IsNot Nothing Then
                    ipOutDst.ActiveLayer.Dispose()
                    ipOutDst.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, True, "", "")
                    sMsg = LOC_GEN045
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 0
                Else
                    ' The converter was reached but returned Nothing. A failure transaction entry
                    ' is still written, the general failure lines are logged, and the method
                    ' returns 1.
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, False, "", "")
                    sMsg = LOC_GEN004 & sErrMsg
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 1
                End If
            Else
                ' This is the refusal branch for a licence or existing-output block. Only the
                ' general failure lines are logged, no transaction entry is written, and 1 is
                ' returned.
                sMsg = LOC_GEN004 & sErrMsg
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                sMsg = LOC_GEN002
                Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                lRet = 1
            End If
        Catch ex As Exception
            ' Any exception from opening, checking or converting is logged by its message and
            ' turned into a return value of 1. No transaction entry is written on this path.
            sMsg = ex.Message & NativeMethods.GetNewLine()
            Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
            lRet = 1
        Finally
            ' Runs on every exit, including the early Return 1 paths and the Catch, so the input
            ' handle is handed to ReleaseDataset once per call.
            ReleaseDataset(ipInDst)
        End Try

        Return lRet
    End Function

    ''' <summary> Convert Polylines to Multipoints
    ''' </summary>
    ''' <param name="sInDatasetName">(input) Name of input dataset to be converted</param>
    ''' <param name="sOutFName">(input) Output File Name</param>
    ''' <param name="bKeepZ">(input) Whether to keep Z attribute and field</param>
    ''' <param name="bKeepM">(input) Whether to keep M attribute and field</param>
    Public Function PolylinesToMultipoints(ByVal sInDatasetName As String, ByVal sOutFName As String, Optional ByVal bKeepZ As Boolean = False, Optional ByVal bKeepM As Boolean = False) As Integer
        ' Mirrors MultipointsToPolylines with the geometry gate reversed, and keeps the same
        ' return codes and logging. The shared checks are written out in each method, so a change
        ' to them has to be repeated in all of them.
        Dim sPROC_NAME As String = "PolylinesToMultipoints: "
        Dim bCanUseSHP As Boolean = False
        Dim sMsg As String
        Dim lRet As Integer
        Dim ipInDst As DatasetHandle = Nothing
        Dim ipOutDst As DatasetHandle = Nothing
        Dim sErrMsg As String = String.Empty

        Try
			' A Nothing handle ends the call with 1 after logging LOC_GEN036, and the Finally
			' block still runs.
			ipInDst = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ipInDst Is Nothing Then
                sMsg = LOC_GEN036 & NativeMethods.GetNewLine()
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
                Return 1
            End If
            ' Only polyline input passes. LOC_GEN053 is the same rejection message
            ' PolylinesToPoints uses for its polyline gate.
            If DatasetKind.GetDatasetType(ipInDst) <> GEO_POLYLINES Then ' Only accept polylines
                sMsg = LOC_GEN053 & NativeMethods.GetNewLine()
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
                Return 1
            End If

            ' Check whether the tool is licensed
            Call LicenseChecker.RefreshLicense()
            ' Same licence rule as the other methods: any sum other than exactly 10 reports a
            ' problem and blocks the conversion. Past that, a full level or the extension is
            ' required.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Call LicenseChecker.ReportLicenseProblem("")
                sErrMsg = ""
                bCanUseSHP = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sErrMsg = ""
                    If LicenseState.HasExtension Then bCanUseSHP = True Else bCanUseSHP = False
                Else
                    bCanUseSHP = True
                End If
            End If

            If bCanUseSHP Then
                ' An existing output name blocks the run here too, returning 1 with no transaction
                ' entry.
                If DatasetHandle.OutputExists(sOutFName) Then ' DON'T use coordinate system
                    sErrMsg = ""
                    bCanUseSHP = False
                Else
                    bCanUseSHP = True
                End If
            End If

            ' Reached by both allowed and refused runs, as in the other methods.
            Call EnvironmentSetup.InitializeEnvironment()
            Call EnvironmentSetup.InitializeEnvironment()
            If bCanUseSHP Then
                sMsg = LOC_GEN037
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                ' Unlike MultipointsToPolylines, no output format constant is passed. The
                ' converter receives only the input handle, the output name and the two Z/M flags.
                ipOutDst = GeometryConverter.PolylinesToMultipoints(ipInDst, sOutFName, bKeepZ, bKeepM)
                ' The output layer is disposed before its dataset, success is logged to both logs,
                ' and 0 is returned.
                If ipOutDst IsNot Nothing Then
                    ipOutDst.ActiveLayer.Dispose()
                    ipOutDst.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, True, "", "")
                    sMsg = LOC_GEN045
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 0
                Else
                    ' A Nothing output after a permitted run is recorded as a failed transaction,
                    ' and 1 is returned.
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, False, "", "")
                    sMsg = LOC_GEN004 & sErrMsg
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 1
                End If
            Else
                sMsg = LOC_GEN004 & sErrMsg
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                sMsg = LOC_GEN002
                Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                lRet = 1
            End If
        Catch ex As Exception
            ' Exceptions become 1 after their message is logged.
            sMsg = ex.Message & NativeMethods.GetNewLine()
            Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
            lRet = 1
		Finally
			' Releases the input on every exit path, including the early returns above.
			ReleaseDataset(ipInDst)
		End Try

		Return lRet
	End Function

	''' <summary> Convert points to polylines
	''' </summary>
	''' <param name="sInDatasetName">(input) Name of input dataset to be converted</param>
	''' <param name="sOutFName">(input) Output FC File Name</param>
	''' <param name="sIdField">(input) FieldName where the ID of each point to be stored</param>
	''' <param name="sOrderField">(input) Field name for ordering the points to be connected to polylines</param>
	''' <param name="sZFieldName">(input) Field name where Z is attributed to points to be stored</param>
	''' <param name="sMFieldName">(input) Field name where M is attributed to points to be stored</param>
	''' <param name="sLinkField">(input) Field name where the nearest link ID is stored </param>
	Function PointsToPolylines(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sIdField As String, Optional ByVal sOrderField As String = "", Optional ByVal sZFieldName As String = "", Optional ByVal sMFieldName As String = "", Optional ByVal sLinkField As String = "") As Integer
        ' Joins point features into lines through GeometryConverter.PointsToLines. sIdField,
        ' sOrderField and the optional Z, M and link field names are forwarded unchanged, with
        ' empty strings as their defaults. The method is declared without an access modifier,
        ' unlike the multipoint and polyline methods.
        Dim sPROC_NAME As String = "PointsToPolylines: "
        Dim bCanUseSHP As Boolean = False
        Dim sMsg As String
        Dim lRet As Integer
        Dim ipInDst As DatasetHandle = Nothing
        Dim ipOutDst As DatasetHandle
        Dim sErrMsg As String

        sErrMsg = String.Empty

        Try

            ' The opened handle feeds both the type gate and the converter, and is released in
            ' Finally.
            ipInDst = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ipInDst Is Nothing Then
                sMsg = LOC_GEN036 & NativeMethods.GetNewLine()
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
                Return 1
            End If
            ' Only point input is accepted. LOC_GEN001 is the rejection message shared by all
            ' three point-based methods.
            If DatasetKind.GetDatasetType(ipInDst) <> GEO_POINTS Then ' Only accept points
                sMsg = LOC_GEN001 & NativeMethods.GetNewLine()
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
                Return 1
            End If


            Call LicenseChecker.RefreshLicense()
            ' Requires the weighted count sum to equal 10, then a full licence or the extension.
            ' Otherwise the refusal branch returns 1.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Call LicenseChecker.ReportLicenseProblem("")
                sErrMsg = ""
                bCanUseSHP = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sErrMsg = ""
                    If LicenseState.HasExtension Then bCanUseSHP = True Else bCanUseSHP = False
                Else
                    bCanUseSHP = True
                End If
            End If

            If bCanUseSHP Then
                ' An existing output blocks the conversion. With the flag False, the converter
                ' below is skipped.
                If DatasetHandle.OutputExists(sOutFName) Then ' DON'T use coordinate system
                    sErrMsg = ""
                    bCanUseSHP = False
                Else
                    bCanUseSHP = True
                End If
            End If

            Call EnvironmentSetup.InitializeEnvironment()
            Call EnvironmentSetup.InitializeEnvironment()
            If bCanUseSHP Then
                sMsg = LOC_GEN037
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                ' GEO_POLYLINES selects the output geometry. PointsToPolygons and
                ' PointsToMultipoints call this same routine with the same argument order and
                ' differ only in this constant.
                ipOutDst = GeometryConverter.PointsToLines(ipInDst, sOutFName, sIdField, sOrderField, GEO_POLYLINES, sZFieldName, sMFieldName, sLinkField)
                ' A non-Nothing result counts as success: the layer, then the dataset, is
                ' disposed, and 0 is returned.
                If ipOutDst IsNot Nothing Then
                    ipOutDst.ActiveLayer.Dispose()
                    ipOutDst.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, True, "", "")
                    sMsg = LOC_GEN045
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 0
                Else
                    ' The converter produced nothing, so a failure entry is written to the
                    ' transaction log and 1 is returned.
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, False, "", "")
                    sMsg = LOC_GEN004 & sErrMsg
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 1
                End If
            Else
                ' A licence or existing-output refusal logs the failure lines without a
                ' transaction entry.
                sMsg = LOC_GEN004 & sErrMsg
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                sMsg = LOC_GEN002
                Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                lRet = 1
            End If
        Catch ex As Exception
            sMsg = ex.Message & NativeMethods.GetNewLine()
            Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
            lRet = 1
        Finally
            ' The Finally block releases the input whichever way the Try ended.
            ReleaseDataset(ipInDst)
        End Try

        Return lRet
    End Function

	''' <summary> Convert points to polygons
	''' </summary>
	''' <param name="sInDatasetName">(input) Name of input dataset to be converted</param>
	''' <param name="sOutFName">(input) Output FC File Name</param>
	''' <param name="sIdField">(input) FieldName where the ID of each point to be stored</param>
	''' <param name="sOrderField">(input) Field name for ordering the points to be connected to polygons</param>
	''' <param name="sZFieldName">(input) Field name where Z is attributed to points to be stored</param>
	''' <param name="sMFieldName">(input) Field name where M is attributed to points to be stored</param>
	''' <param name="sLinkField">(input) Field name where the nearest link ID is stored </param>
	Function PointsToPolygons(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sIdField As String, Optional ByVal sOrderField As String = "", Optional ByVal sZFieldName As String = "", Optional ByVal sMFieldName As String = "", Optional ByVal sLinkField As String = "") As Integer
        ' Identical to PointsToPolylines except for the geometry constant handed to PointsToLines.
        ' Every check, log message and return code matches.
        Dim sPROC_NAME As String = "PointsToPolygons: "
        Dim bCanUseSHP As Boolean = False
        Dim sMsg As String
        Dim lRet As Integer
        Dim ipInDst As DatasetHandle = Nothing
        Dim ipOutDst As DatasetHandle
        Dim sErrMsg As String

        sErrMsg = String.Empty

        Try

            ipInDst = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ipInDst Is Nothing Then
                sMsg = LOC_GEN036 & NativeMethods.GetNewLine()
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
                Return 1
            End If
            ' Polygons are built only from point input. Anything else returns 1 with LOC_GEN001.
            If DatasetKind.GetDatasetType(ipInDst) <> GEO_POINTS Then ' Only accept points
                sMsg = LOC_GEN001 & NativeMethods.GetNewLine()
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
                Return 1
            End If


            Call LicenseChecker.RefreshLicense()
            ' The weighted count sum must be exactly 10 before the licence level is even looked
            ' at.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Call LicenseChecker.ReportLicenseProblem("")
                sErrMsg = ""
                bCanUseSHP = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sErrMsg = ""
                    If LicenseState.HasExtension Then bCanUseSHP = True Else bCanUseSHP = False
                Else
                    bCanUseSHP = True
                End If
            End If

            If bCanUseSHP Then
                ' Refuses to write over an output name that already exists.
                If DatasetHandle.OutputExists(sOutFName) Then ' DON'T use coordinate system
                    sErrMsg = ""
                    bCanUseSHP = False
                Else
                    bCanUseSHP = True
                End If
            End If

            Call EnvironmentSetup.InitializeEnvironment()
            Call EnvironmentSetup.InitializeEnvironment()
            If bCanUseSHP Then
                sMsg = LOC_GEN037
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                ' GEO_POLYGONS asks the shared PointsToLines routine for polygon output, using the
                ' same ID, order, Z, M and link field arguments.
                ipOutDst = GeometryConverter.PointsToLines(ipInDst, sOutFName, sIdField, sOrderField, GEO_POLYGONS, sZFieldName, sMFieldName, sLinkField)
                ' On success the output's layer and dataset are disposed here, while the input is
                ' left to the Finally block.
                If ipOutDst IsNot Nothing Then
                    ipOutDst.ActiveLayer.Dispose()
                    ipOutDst.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, True, "", "")
                    sMsg = LOC_GEN045
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 0
                Else
                    ' The failure transaction entry is written only when the converter ran and
                    ' returned Nothing.
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, False, "", "")
                    sMsg = LOC_GEN004 & sErrMsg
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 1
                End If
            Else
                ' The refusal path returns 1 without touching the transaction log.
                sMsg = LOC_GEN004 & sErrMsg
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                sMsg = LOC_GEN002
                Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                lRet = 1
            End If
        Catch ex As Exception
            sMsg = ex.Message & NativeMethods.GetNewLine()
            Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
            lRet = 1
        Finally
            ' Releases the input even after the early returns inside Try.
            ReleaseDataset(ipInDst)
        End Try

        Return lRet
    End Function

    ''' <summary> Convert points to multipoints
    ''' </summary>
    ''' <param name="sInDatasetName">(input) Name of input dataset to be converted</param>
    ''' <param name="sOutFName">(input) Output FC File Name</param>
    ''' <param name="sIdField">(input) FieldName where the ID of each point to be stored</param>
    Function PointsToMultipoints(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sIdField As String, Optional ByVal sOrderField As String = "", Optional ByVal sZFieldName As String = "", Optional ByVal sMFieldName As String = "", Optional ByVal sLinkField As String = "") As Integer
        ' The same pipeline as the other point conversions. The order, Z, M and link parameters
        ' are optional and forwarded to the converter as given.
        Dim sPROC_NAME As String = "PointsToMultipoints: "
        Dim bCanUseSHP As Boolean = False
        Dim sMsg As String
        Dim lRet As Integer
        Dim ipInDst As DatasetHandle = Nothing
        Dim ipOutDst As DatasetHandle
        Dim sErrMsg As String

        sErrMsg = String.Empty

        Try

            ' Opens the input first, since both the type check and the conversion need the handle.
            ipInDst = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ipInDst Is Nothing Then
                sMsg = LOC_GEN036 & NativeMethods.GetNewLine()
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
                Return 1
            End If
            ' Only point input continues. Other geometries log LOC_GEN001 and return 1.
            If DatasetKind.GetDatasetType(ipInDst) <> GEO_POINTS Then ' Only accept points
                sMsg = LOC_GEN001 & NativeMethods.GetNewLine()
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
                Return 1
            End If


            Call LicenseChecker.RefreshLicense()
            ' A failed sum test calls ReportLicenseProblem and forces the refusal branch.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Call LicenseChecker.ReportLicenseProblem("")
                sErrMsg = ""
                bCanUseSHP = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sErrMsg = ""
                    If LicenseState.HasExtension Then bCanUseSHP = True Else bCanUseSHP = False
                Else
                    bCanUseSHP = True
                End If
            End If

            If bCanUseSHP Then
                ' An existing output name turns the flag off and leads to a return value of 1.
                If DatasetHandle.OutputExists(sOutFName) Then ' DON'T use coordinate system
                    sErrMsg = ""
                    bCanUseSHP = False
                Else
                    bCanUseSHP = True
                End If
            End If

            Call EnvironmentSetup.InitializeEnvironment()
            Call EnvironmentSetup.InitializeEnvironment()
            If bCanUseSHP Then
                sMsg = LOC_GEN037
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                ' GEO_MULTIPOINTS selects multipoint output from the same routine used here for
                ' lines and polygons.
                ipOutDst = GeometryConverter.PointsToLines(ipInDst, sOutFName, sIdField, sOrderField, GEO_MULTIPOINTS, sZFieldName, sMFieldName, sLinkField)
                ' The output layer is disposed before the dataset, as in every success branch in
                ' this class.
                If ipOutDst IsNot Nothing Then
                    ipOutDst.ActiveLayer.Dispose()
                    ipOutDst.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, True, "", "")
                    sMsg = LOC_GEN045
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 0
                Else
                    ' A Nothing output after the checks passed is logged as a failed transaction.
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, False, "", "")
                    sMsg = LOC_GEN004 & sErrMsg
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 1
                End If
            Else
                ' Refusals log only the general failure message lines.
                sMsg = LOC_GEN004 & sErrMsg
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                sMsg = LOC_GEN002
                Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                lRet = 1
            End If
        Catch ex As Exception
            sMsg = ex.Message & NativeMethods.GetNewLine()
            Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
            lRet = 1
        Finally
            ' The input handle is released on all exits.
            ReleaseDataset(ipInDst)
        End Try

        Return lRet
    End Function

    ''' <summary> Convert Multipoints to Points
    ''' </summary>
    ''' <param name="sInDatasetName">(input) Name of input dataset to be converted</param>
    ''' <param name="sOutFName">(input) Output FC File Name</param>
    Function MultipointsToPoints(ByVal sInDatasetName As String, ByVal sOutFName As String, Optional ByVal bKeepZ As Boolean = False, Optional ByVal bKeepM As Boolean = False) As Integer
		' Splits multipoint features into single points. Here sErrMsg is set inside the Try block
		' rather than before it, but every path still assigns it before it is read.
		Dim sPROC_NAME As String = "MultipointsToPoints: "
		Dim bCanUseSHP As Boolean = False
		Dim sMsg As String
		Dim lRet As Integer
		Dim ipInDst As DatasetHandle = Nothing
		Dim ipOutDst As DatasetHandle
		Dim sErrMsg As String
		Try

			sErrMsg = String.Empty
			' A failed open logs LOC_GEN036 and returns 1, while Finally still runs.
			ipInDst = DatasetHandle.OpenDataset(sInDatasetName, "")
			If ipInDst Is Nothing Then
				sMsg = LOC_GEN036 & NativeMethods.GetNewLine()
				Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
				Return 1
			End If
			' Uses the same multipoint gate and LOC_GEN052 message as MultipointsToPolylines.
			If DatasetKind.GetDatasetType(ipInDst) <> GEO_MULTIPOINTS Then ' Only accept multipoints
				sMsg = LOC_GEN052 & NativeMethods.GetNewLine()
				Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
				Return 1
			End If

			Call LicenseChecker.RefreshLicense()
			' The sum must equal 10, and then a full level or the extension decides the flag.
			If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
				Call LicenseChecker.ReportLicenseProblem("")
				sErrMsg = ""
				bCanUseSHP = False
			Else
				If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
					sErrMsg = ""
					If LicenseState.HasExtension Then bCanUseSHP = True Else bCanUseSHP = False
				Else
					bCanUseSHP = True
				End If
			End If


			If bCanUseSHP Then
				' An existing output name blocks the run.
				If DatasetHandle.OutputExists(sOutFName) Then ' DON'T use coordinate system
					sErrMsg = ""
					bCanUseSHP = False
				Else
					bCanUseSHP = True
				End If
			End If

			' Runs for both allowed and refused runs, after all checks.
			Call EnvironmentSetup.InitializeEnvironment()
			Call EnvironmentSetup.InitializeEnvironment()
			If bCanUseSHP Then
                sMsg = LOC_GEN037
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                ' Z and M are kept only when bKeepZ and bKeepM are True. Both default to False, so
                ' a plain call drops them.
                ipOutDst = GeometryConverter.MultipointsToPoints(ipInDst, sOutFName, bKeepZ, bKeepM)
                ' Success disposes the output layer, then the dataset, before logging and
                ' returning 0.
                If ipOutDst IsNot Nothing Then
                    ipOutDst.ActiveLayer.Dispose()
                    ipOutDst.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, True, "", "")
                    sMsg = LOC_GEN045
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 0
                Else
                    ' The converter was reached but failed, so a failure transaction entry is
                    ' written and 1 is returned.
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, False, "", "")
                    sMsg = LOC_GEN004 & sErrMsg
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 1
                End If
            Else
                ' The licence or existing-output refusal returns 1 with no transaction entry.
                sMsg = LOC_GEN004 & sErrMsg
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                sMsg = LOC_GEN002
                Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                lRet = 1
            End If
        Catch ex As Exception
            ' Any exception is logged by its message and mapped to 1.
            sMsg = ex.Message & NativeMethods.GetNewLine()
            Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
            lRet = 1
        Finally
            ' The input is released after success, failure, refusal or exception alike.
            ReleaseDataset(ipInDst)
        End Try

        Return lRet
    End Function

    ''' <summary> Convert Polylines to Points
    ''' </summary>
    ''' <param name="sInDatasetName">(input) Name of input dataset to be converted</param>
    ''' <param name="sOutFName">(input) Output FC File Name</param>
    ''' <param name="sOption">(input) Where the points are placed along the polylines</param>
    Public Function PolylinesToPoints(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sOption As String, Optional ByVal bAngle As Boolean = False, Optional ByVal bRemoveDuplicates As Boolean = False, Optional ByVal bPosition As Boolean = False, Optional ByVal bKeepZ As Boolean = False, Optional ByVal bKeepM As Boolean = False) As Integer
        ' Places points along polylines according to sOption. sToolName and the DOT_TXT extension
        ' are fixed locals handed to the converter rather than caller parameters.
        Dim sPROC_NAME As String = "PolylinesToPoints: "
        Dim sToolName As String = ""
        Dim sXTND_NAME As String = DOT_TXT
		Dim bCanUseSHP As Boolean = False
		Dim sMsg As String
		Dim lRet As Integer
		Dim ipInDst As DatasetHandle = Nothing
		Dim ipOutDst As DatasetHandle
		Dim sErrMsg As String

		sErrMsg = String.Empty

		Try

			' A Nothing handle ends with 1 after logging LOC_GEN036.
			ipInDst = DatasetHandle.OpenDataset(sInDatasetName, "")
			If ipInDst Is Nothing Then
				sMsg = LOC_GEN036 & NativeMethods.GetNewLine()
				Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
				Return 1
			End If
			' Only polyline input passes, logging LOC_GEN053 otherwise.
			If DatasetKind.GetDatasetType(ipInDst) <> GEO_POLYLINES Then ' Only accept polylines
				sMsg = LOC_GEN053 & NativeMethods.GetNewLine()
				Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
				Return 1
			End If

			' sOption is compared case-insensitively with PLPT_OPT_VERTEX, PLPT_OPT_DN and
			' PLPT_OPT_EVERY, and any other value logs LOC_GEN050 and returns 1 before the licence
			' check. Or evaluates all three comparisons. A Nothing sOption throws at ToUpper,
			' which the Catch turns into a return value of 1.
			If Not (sOption.ToUpper = TorvaRiaWareTypes.PLPT_OPT_VERTEX.ToUpper Or sOption.ToUpper = TorvaRiaWareTypes.PLPT_OPT_DN.ToUpper Or sOption.ToUpper = TorvaRiaWareTypes.PLPT_OPT_EVERY.ToUpper) Then
				sMsg = LOC_GEN050
				Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
				Return 1
			End If


			Call LicenseChecker.RefreshLicense()
			' The licence is checked only after the option is valid, so a bad option never calls
			' ReportLicenseProblem.
			If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
				Call LicenseChecker.ReportLicenseProblem("")
				sErrMsg = ""
				bCanUseSHP = False
			Else
				If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
					sErrMsg = ""
					If LicenseState.HasExtension Then bCanUseSHP = True Else bCanUseSHP = False
				Else
					bCanUseSHP = True
				End If
			End If

			If bCanUseSHP Then
				' An existing output name blocks the conversion and returns 1.
				If DatasetHandle.OutputExists(sOutFName) Then ' DON'T use coordinate system
					sErrMsg = ""
					bCanUseSHP = False
				Else
					bCanUseSHP = True
				End If
			End If

			' Runs for allowed and refused runs alike.
			Call EnvironmentSetup.InitializeEnvironment()
			Call EnvironmentSetup.InitializeEnvironment()
			If bCanUseSHP Then
                sMsg = LOC_GEN037
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                ' The argument order here differs from this method's signature. bRemoveDuplicates
                ' follows sOption, then come the tool name and extension, then bPosition before
                ' bAngle, then Z and M. Keep this mapping when editing either list.
                ipOutDst = GeometryConverter.PolylinesToPoints(ipInDst, sOutFName, sOption, bRemoveDuplicates, sToolName, sXTND_NAME, bPosition, bAngle, bKeepZ, bKeepM)
                ' Success disposes the output layer, then the dataset, logs, and returns 0.
                If ipOutDst IsNot Nothing Then
                    ipOutDst.ActiveLayer.Dispose()
                    ipOutDst.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, True, "", "")
                    sMsg = LOC_GEN045
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 0
                Else
                    ' A Nothing result after a permitted run is logged as a failed transaction.
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, False, "", "")
                    sMsg = LOC_GEN004 & sErrMsg
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 1
                End If
            Else
                ' The refusal branch logs the failure lines and returns 1.
                sMsg = LOC_GEN004 & sErrMsg
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                sMsg = LOC_GEN002
                Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                lRet = 1
            End If

        Catch ex As Exception
            ' An exception, including one from a Nothing sOption, is logged by its message and
            ' returns 1.
            sMsg = ex.Message & NativeMethods.GetNewLine()
            Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
            lRet = 1
        Finally
            ' Releases the input on every exit path.
            ReleaseDataset(ipInDst)
        End Try

        Return lRet
    End Function

#End Region

#Region "Explode Multipart"
    ''' <summary> Explode multipart polylines or polygons into single parts
    ''' </summary>
    ''' <param name="sInDatasetName">(input) Name of input dataset to be converted</param>
    ''' <param name="sOutFName">(input) Output FC File Name</param>
    Public Function ExplodeMultipart(ByVal sInDatasetName As String, ByVal sOutFName As String) As Integer
        ' Splits multipart polylines or polygons into single-part features. bCanUseSHP has no
        ' initial value here, but every licence branch assigns it before it is read.
        Dim sPROC_NAME As String = "ExplodeMultipart: "
        Dim bCanUseSHP As Boolean
        Dim sMsg As String
        Dim lRet As Integer
        Dim ipInDst As DatasetHandle = Nothing
        Dim ipOutDst As DatasetHandle

        Dim sErrMsg As String

        Try
            sErrMsg = String.Empty
            ' A failed open returns 1 after logging, and Finally still runs.
            ipInDst = DatasetHandle.OpenDataset(sInDatasetName, "")
            If ipInDst Is Nothing Then
                sMsg = LOC_GEN036 & NativeMethods.GetNewLine()
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
                Return 1
            End If
            ' Accepts two geometry types. Or evaluates both GetDatasetType calls, so the type is
            ' read twice. Points or multipoints log LOC_GEN064 and return 1.
            If Not (DatasetKind.GetDatasetType(ipInDst) = GEO_POLYLINES Or DatasetKind.GetDatasetType(ipInDst) = GEO_POLYGONS) Then ' Only accept polylines or polygons
                sMsg = LOC_GEN064 & NativeMethods.GetNewLine()
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, False)
                Return 1
            End If

            Call LicenseChecker.RefreshLicense()
            ' The sum must equal 10, followed by the full-level or extension test.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Call LicenseChecker.ReportLicenseProblem("")
                sErrMsg = ""
                bCanUseSHP = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sErrMsg = ""
                    If LicenseState.HasExtension Then bCanUseSHP = True Else bCanUseSHP = False
                Else
                    bCanUseSHP = True
                End If
            End If


            If bCanUseSHP Then
                ' An existing output name blocks the run before StateCopyModule is reached.
                If DatasetHandle.OutputExists(sOutFName) Then ' DON'T use coordinate system
                    sErrMsg = ""
                    bCanUseSHP = False
                Else
                    bCanUseSHP = True
                End If
            End If

            ' Runs after all checks for allowed and refused runs.
            Call EnvironmentSetup.InitializeEnvironment()
            Call EnvironmentSetup.InitializeEnvironment()
            If bCanUseSHP Then
                sMsg = LOC_GEN037
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                ' Delegates to StateCopyModule rather than GeometryConverter, passing the
                ' shapefile format constant along with a fixed False and an empty string.
                ipOutDst = StateCopyModule.ExplodeMultipart(ipInDst, sOutFName, GEO_ESRI_SHAPEFILE, False, "")
                ' A non-Nothing result is success: the layer and dataset are disposed, both logs
                ' are written, and 0 is returned.
                If ipOutDst IsNot Nothing Then
                    ipOutDst.ActiveLayer.Dispose()
                    ipOutDst.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, True, "", "")
                    sMsg = LOC_GEN045
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 0
                Else
                    ' The routine ran but returned Nothing, so a failure transaction entry is
                    ' written and 1 is returned.
                    GeneralConstants.WriteTransactionLogEntry(sPROC_NAME, sInDatasetName, sOutFName, False, "", "")
                    sMsg = LOC_GEN004 & sErrMsg
                    Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                    sMsg = LOC_GEN002
                    Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                    lRet = 1
                End If
            Else
                ' Refusal logs the failure lines with no transaction entry.
                sMsg = LOC_GEN004 & sErrMsg
                Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
                sMsg = LOC_GEN002
                Call GeneralConstants.WriteToLogFile(sMsg, "", False)
                lRet = 1
            End If
        Catch ex As Exception
            ' An exception is logged by its message and yields 1.
            sMsg = ex.Message & NativeMethods.GetNewLine()
            Call GeneralConstants.WriteToLogFile(sMsg, sPROC_NAME, True)
            lRet = 1
        Finally
            ' The input handle is released whichever path ended the Try.
            ReleaseDataset(ipInDst)
        End Try

        Return lRet
    End Function

#End Region

End Class
End Namespace
