' Turns caller parameters into calls to FeatureGenerator that write a new tile, grid or point
' dataset, and returns 0 on success and 1 on any failure. Every public function follows the same
' sequence: open and check the reference or input dataset, run a licence gate, refuse to overwrite
' an existing output, initialise the environment, call the generator, then dispose the returned
' layer and dataset and write a transaction-log entry. The two tile functions first build either
' an envelope or a lower-left origin plus a tile width. The four polygon functions require
' polygonal input and, under a non-full licence with an extension, refuse inputs of more than 100
' features. Progress and error text goes to the log file through GeneralConstants, and each
' Finally block releases the dataset opened at the start.
Imports MelroDor.cyvoVoErrorEnums
Imports MelroDor.cyvoVoWarningEnums
Imports MelroDor.cyvoVoUserMsgEnums
Imports AlneRix.CYVOVOOutSupport
Imports ETNetwork.NetConnection
Imports MelroDor.cyvoVoOutNames
Imports OSGeo.OGR
Imports ETNetworkX
Imports OSGeo.OSR
Imports DataAccess
Namespace AlneRix
Partial Public Class CYVOVOOutRun


#Region "Tiles"
	''' <summary>
	''' Creates tiles (shapefiles) using extent from either a data set or specified min/max values for X/Y.
	''' </summary>
	''' <param name="sOutFName"></param>
	''' <param name="sTileType"></param>
	''' <param name="sSizeRepresents"></param>
	''' <param name="dSize"></param>
	''' <param name="sOrientation"></param>
	''' <param name="bExtentsFromReferenceDataset"></param>
	''' <param name="sReferenceDatasetName"></param>
	''' <param name="dMinX"></param>
	''' <param name="dMinY"></param>
	''' <param name="dMaxX"></param>
	''' <param name="dMaxY"></param>
	''' <returns></returns>
	Public Function CreateTilesExtent(sOutFName As String, _
									  sTileType As String, _
									  sSizeRepresents As String, _
									  dSize As Double, _
									  sOrientation As String, _
									  bExtentsFromReferenceDataset As Boolean, _
									  Optional ByVal sReferenceDatasetName As String = "", _
									  Optional ByVal dMinX As Double = 0.0, _
									  Optional ByVal dMinY As Double = 0.0, _
									  Optional ByVal dMaxX As Double = 0.0, _
									  Optional ByVal dMaxY As Double = 0.0) As Integer

		' sEpithet tags every log write and the transaction-log entry made by this function, so
		' its log lines can be told apart from those of the other tools.
		Dim sEpithet As String = "CreateTilesExtent"

		Const OriginalErrorMessage As String = "Error creating output."
		Dim sProcName As String = "CreateTilesExtent"
		Dim sErrorMessageFName As String = cmE_UnexpectedProcessingError

		' bOKToContinue carries the result of the licence gate and then of the overwrite check;
		' the generator runs only if both leave it True.
		Dim bOKToContinue As Boolean
		Dim sUserMessage As String = String.Empty
		' Declared outside the Try so the Finally block can release the reference dataset on every
		' exit, including the early Returns below.
		Dim reader2 As DatasetHandle = Nothing

		Try		'Try #1

			Dim sWarningMsgFName As String

			Dim cyvoVoOutRef As DataAccess.Envelope
			Dim cs As OSGeo.OSR.SpatialReference

			' An empty reference name leaves reader2 as Nothing; any other name is opened. Every
			' later branch treats Nothing as meaning no reference dataset is available.
			If Trim(sReferenceDatasetName.Length) = 0 Then
				reader2 = Nothing
			Else
				reader2 = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
			End If

			' When the extent comes from the reference dataset, that dataset is mandatory: without
			' it the function logs and returns 1 before any licence check. Both its spatial
			' reference and its extent are then used.
			If (bExtentsFromReferenceDataset = True) Then

				Select Case True	'True case used for single if

					Case reader2 Is Nothing

						sWarningMsgFName = DS_RestrictedDataset & NativeMethods.GetNewLine()
						Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
						Return 1

					Case Else

						'Retrieve info extracted from input shapefile, raster or processed dem.
						cs = reader2.ActiveLayer.GetSpatialRef()

						' The whole extent of the reference dataset becomes the area to be tiled,
						' with no offset or padding applied here.
						cyvoVoOutRef = reader2.GetExtent()

						' A zero or negative width or height is rejected before the licence check,
						' so a degenerate area never reaches the generator; the same test is
						' repeated on the explicit-extent path.
						If cyvoVoOutRef.Width() <= 0 Or cyvoVoOutRef.Height() <= 0 Then
							sWarningMsgFName = RG_BadVectorData_NxNCellSize & NativeMethods.GetNewLine()
							Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
							Return 1
						End If
				End Select
			Else
				' The constructor takes min X, max X, min Y, max Y, which differs from the
				' parameter order (min X, min Y, max X, max Y); swapping these would produce a
				' wrong envelope.
				cyvoVoOutRef = New DataAccess.Envelope(dMinX, dMaxX, dMinY, dMaxY)

				' Same degenerate-area test as the reference path, applied to the caller's four
				' bounds.
				If cyvoVoOutRef.Width() <= 0 Or cyvoVoOutRef.Height() <= 0 Then
					sWarningMsgFName = RG_BadVectorData_NxNCellSize & NativeMethods.GetNewLine()
					Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
					Return 1
				End If

				' On this path the reference dataset is optional: a missing one is only logged, cs
				' stays Nothing, and the tiles are generated without a spatial reference while
				' processing continues.
				If (reader2 Is Nothing) Then
					sWarningMsgFName = cDSP_RestrictedDataset & NativeMethods.GetNewLine()
					Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
					cs = Nothing
				Else
					cs = reader2.ActiveLayer.GetSpatialRef()
				End If
			End If

			' Licence gate with three outcomes: if the first test fails, a problem is reported and
			' the run stops; a non-full licence stops unless an extension is present; a full
			' licence continues. The chosen message is kept in sUserMessage for the failure log.
			LicenseChecker.RefreshLicense()
			If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
				Dim bNotified As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
				sUserMessage = StringDecoder.Decode(55714)
				bOKToContinue = False
			ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
				' sUserMessage is set even when the extension lets processing continue, so this
				' text is what gets appended to the failure message if the generator later returns
				' Nothing.
				sUserMessage = cmU_NoSubModuleLicence_ErrNum & vbCrLf
				If LicenseState.HasExtension Then
					bOKToContinue = True
				Else
					bOKToContinue = False
				End If
			Else
				bOKToContinue = True
			End If

			' The overwrite test runs only after the licence has passed; an existing output stops
			' the run rather than being replaced, and its message then replaces any earlier text.
			If (bOKToContinue) Then
				If DatasetHandle.OutputExists(sOutFName) Then
					sUserMessage = cmE_ErrorOverWrite & vbCrLf
					bOKToContinue = False
				Else
					bOKToContinue = True
				End If
			End If

			Dim bOffSet As Boolean

			' These calls sit outside both If blocks, so the environment is initialised even on
			' paths that are about to return 1.
			bOffSet = EnvironmentSetup.InitializeEnvironment()
			bOffSet = EnvironmentSetup.InitializeEnvironment()

			'''''THERE IS A LICENSE
			If (bOKToContinue) Then

				sWarningMsgFName = "Operation in progress."
				GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

				' The generator receives the checked envelope, the tile type, orientation, size
				' and size-meaning exactly as passed in, and cs, which may be Nothing on the
				' explicit-extent path. A Nothing result counts as failure.
				Dim newlayer As DatasetHandle = FeatureGenerator.CreateTilesFromExtent(sOutFName, _
													   cyvoVoOutRef, _
													   sTileType, _
													   sOrientation, _
													   dSize, _
													   sSizeRepresents, _
													   cs)

				If Not newlayer Is Nothing Then

					' The layer is disposed before the dataset that holds it; the handle is not
					' kept after success, so both are released right away.
					newlayer.ActiveLayer.Dispose()
					newlayer.Dataset.Dispose()

					' The input-name argument is empty because this tool reads no input dataset;
					' only the output name and the success flag are recorded.
					GeneralConstants.WriteTransactionLogEntry(sEpithet, "", sOutFName, True, "", "")

					sWarningMsgFName = cmU_WarningOperationCompleted
					GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

					' Done is written without the function tag, as the closing line of the run in
					' the log.
					sWarningMsgFName = Done
					GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

					Return 0
				Else
					' The failure entry mirrors the success entry but with False, so the
					' transaction log records the attempt either way.
					GeneralConstants.WriteTransactionLogEntry(sEpithet, "", sOutFName, False, "", "")

					'Output an error message.
					sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMessage
					GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

					sWarningMsgFName = Done
					GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

					Return 1
				End If
			Else
				' Reached when the licence gate or the overwrite check refused; sUserMessage says
				' which one, and it is appended to the could-not-complete text.
				sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMessage
				GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

				sWarningMsgFName = Done
				GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

				Return 1
			End If

		Catch exc As Exception 'Catch #1

			' Any exception is reduced to its message in the log and a return of 1; no
			' transaction-log entry is written on this path.
			GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetNewLine(), sEpithet, True)

			Return 1

		Finally 'Catch #1
			' Finally runs after every Return above, including the early ones, so the reference
			' dataset is released on all paths; reader2 is still Nothing when no name was given.
			ReleaseDataset(reader2)
		End Try ' Try #1 that started this block of Catches at the top of this procedure.

	End Function
	''' <summary>
	''' Creates tiles (shapefiles) using origin to calculate extent.
	''' </summary>
	''' <param name="sOutFName"></param>
	''' <param name="sTileType"></param>
	''' <param name="iNumColumns"></param>
	''' <param name="iNumRows"></param>
	''' <param name="sSizeRepresents"></param>
	''' <param name="dSize"></param>
	''' <param name="sOrientation"></param>
	''' <param name="bOriginFromReferenceDataset"></param>
	''' <param name="sReferenceDatasetName"></param>
	''' <param name="dLowerLeftX"></param>
	''' <param name="dLowerLeftY"></param>
	''' <returns></returns>
	Public Function CreateTilesOrigin(sOutFName As String, _
									  sTileType As String, _
									  iNumColumns As Integer, _
									  iNumRows As Integer, _
									  sSizeRepresents As String, _
									  dSize As Double, _
									  sOrientation As String, _
									  bOriginFromReferenceDataset As Boolean, _
									  Optional ByVal sReferenceDatasetName As String = "", _
									  Optional ByVal dLowerLeftX As Double = 0.0, _
									  Optional ByVal dLowerLeftY As Double = 0.0) As Integer

		' Log tag for this function, used the same way as in CreateTilesExtent.
		Dim sEpithet As String = "CreateTilesOrigin"

		Const OriginalErrorMessage As String = "Error creating output."
		Dim sProcName As String = "CreateTilesOrigin"
		Dim sErrorMessageFName As String = cmE_UnexpectedProcessingError

		Dim bOKToContinue As Boolean
		Dim sUserMessage As String = String.Empty
		' Kept outside the Try so the Finally block can release it after any early Return.
		Dim reader2 As DatasetHandle = Nothing

		Try		'Try #1

			Dim sWarningMsgFName As String

			Dim cyvoVoOutRef As DataAccess.Envelope
			Dim cs As OSGeo.OSR.SpatialReference

			' Same rule as the extent version: an empty name means no reference dataset, and any
			' other name is opened.
			If Trim(sReferenceDatasetName.Length) = 0 Then
				reader2 = Nothing
			Else
				reader2 = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
			End If

			' With the origin taken from the reference dataset, the dataset is required; a missing
			' one logs and returns 1 before any size or licence checks.
			If (bOriginFromReferenceDataset = True) Then

				Select Case True	'True case used for single if

					Case reader2 Is Nothing

						sWarningMsgFName = DS_RestrictedDataset & NativeMethods.GetNewLine()
						GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
						Return 1

					Case Else

						'Create projection info.
						cs = reader2.ActiveLayer.GetSpatialRef()
						cyvoVoOutRef = reader2.GetExtent()
						' The lower-left corner becomes the MinX and MinY of the reference extent,
						' replacing the caller's values. Both are ByVal, so the caller's variables
						' are unchanged. Unlike the extent version, no width or height test is
						' made, because only the corner is used.
						dLowerLeftX = cyvoVoOutRef.MinX
						dLowerLeftY = cyvoVoOutRef.MinY
				End Select
			Else

				' With an explicit origin, the reference dataset only supplies the spatial
				' reference; without it cs stays Nothing and tiles are made without one.
				If (reader2 Is Nothing) Then
					sWarningMsgFName = cDSP_RestrictedDataset & NativeMethods.GetNewLine()
					Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
					cs = Nothing
				Else
					cs = reader2.ActiveLayer.GetSpatialRef()
				End If
			End If

			' An unrecognised size meaning does not abort: it is logged as a parameter error and
			' replaced by hexagon width, so the size is then read as a tile width.
			If sSizeRepresents.ToLower <> cmO_DISTANCELIMIT And _
			sSizeRepresents.ToLower <> cmO_HEXAGONSIDELENGTH And _
			sSizeRepresents.ToLower <> cmO_HEXAGONWIDTH Then
				sWarningMsgFName = cmU_ParameterError
				Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)
				sSizeRepresents = cmO_HEXAGONWIDTH

			End If

			' iNumTiles is set to 4, 6 or 3 according to the tile type; dividing 360 by it gives
			' the angle per side, and half of that feeds the trigonometry below.
			Dim iNumTiles As Integer
			Dim dInteriorAngle As Double
			Dim dDegreesToHalfAngle As Double

			'Determine the number of tiles, the angle to each tile boundary and the angle to each tile vertex.
			Select Case LCase(sTileType)

				' The tile type is lowercased before it is matched against these constants.
				Case cmO_SQUAREGRID

					iNumTiles = 4

				Case cmO_HEXAGONGRID

					iNumTiles = 6

				Case cmO_TRIANGULARGRID

					iNumTiles = 3

				' An unknown tile type stops the run with 1 before the licence gate, because the
				' angles below cannot be computed without it.
				Case Else

					sWarningMsgFName = "Unrecognized tile type. Aborted processing."
					Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)
					Return 1
			End Select

			' Worked values: a square gives 360/4 = 90 and a half-angle of 45; a hexagon gives 60
			' and 30; a triangle gives 120 and 60.
			dInteriorAngle = 360 / iNumTiles
			dDegreesToHalfAngle = dInteriorAngle / 2

			Dim dApothem As Double
			Dim dRadius As Double
			Dim dWidth As Double

			'Calculate the lengths of the apothem, circumradius and height of a tile.
			'See Wikipedia for character definitions.
			Select Case LCase(sSizeRepresents)

				Case cmO_HEXAGONWIDTH

					' dSize is taken as the width. For a square of 10: dApothem = 10/(2·sin 45°) ≈
					' 7.071 and dRadius = 7.071·cos 45° = 5. For a hexagon of 10: dApothem =
					' 10/(2·0.5) = 10 and dRadius = 10·cos 30° ≈ 8.660.
					dWidth = dSize
					' Math.Sin and Math.Cos take radians, so each half-angle in degrees goes
					' through RandomSources.DegreesToRadians first.
					dApothem = dSize / (2 * Math.Sin(RandomSources.DegreesToRadians(dDegreesToHalfAngle)))
					dRadius = (dApothem) * Math.Cos(RandomSources.DegreesToRadians(dDegreesToHalfAngle))

				Case cmO_DISTANCELIMIT

					' dSize is taken as dRadius. For a hexagon of 10: dApothem = 10/cos 30° ≈
					' 11.547 and dWidth = 2·11.547·sin 30° ≈ 11.547.
					dRadius = dSize
					dApothem = dRadius / Math.Cos(RandomSources.DegreesToRadians(dDegreesToHalfAngle))
					dWidth = 2 * dApothem * Math.Sin(RandomSources.DegreesToRadians(dDegreesToHalfAngle))

				Case cmO_HEXAGONSIDELENGTH

					' dSize is taken as dApothem. For a hexagon of 10: dWidth = 2·10·0.5 = 10 and
					' dRadius ≈ 8.660; for a square of 10, dWidth = 2·10·sin 45° ≈ 14.142.
					dApothem = dSize
					dWidth = 2 * dSize * Math.Sin(RandomSources.DegreesToRadians(dDegreesToHalfAngle))
					dRadius = (dApothem) * Math.Cos(RandomSources.DegreesToRadians(dDegreesToHalfAngle))

				Case Else
					dWidth = dSize
					dApothem = dSize / (2 * Math.Sin(RandomSources.DegreesToRadians(dDegreesToHalfAngle)))
					dRadius = (dApothem) * Math.Cos(RandomSources.DegreesToRadians(dDegreesToHalfAngle))


			End Select

			' Same three-way licence gate as the extent function; here it runs only after the
			' tile-type and size checks have passed.
			LicenseChecker.RefreshLicense()
			If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
				Dim bNotified As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
				sUserMessage = StringDecoder.Decode(55714)
				bOKToContinue = False
			ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
				' As in the extent version, this message is kept even when the extension allows
				' the run, so it is appended if the generator fails.
				sUserMessage = cmU_NoSubModuleLicence_ErrNum & vbCrLf
				If LicenseState.HasExtension Then
					bOKToContinue = True
				Else
					bOKToContinue = False
				End If
			Else
				bOKToContinue = True
			End If

			If (bOKToContinue) Then
				' An existing output blocks the run instead of being overwritten; the check is
				' skipped when the licence gate already refused.
				If DatasetHandle.OutputExists(sOutFName) Then
					sUserMessage = cmE_ErrorOverWrite & vbCrLf
					bOKToContinue = False
				Else
					bOKToContinue = True
				End If
			End If

			Dim bOffSet As Boolean

			' Runs on every path that reaches this point, whether or not the checks above passed.
			bOffSet = EnvironmentSetup.InitializeEnvironment()
			bOffSet = EnvironmentSetup.InitializeEnvironment()

			'''''THERE IS A LICENSE
			If (bOKToContinue) Then

				sWarningMsgFName = "Operation in progress."
				GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

				' The generator gets the lower-left corner, the column and row counts, the
				' orientation and dWidth as the tile size; the tile type is passed as given, not
				' lowercased.
				Dim newlayer As DatasetHandle = FeatureGenerator.CreateTilesFromOrigin(sOutFName, _
													  sTileType, _
													  dLowerLeftX, _
													  dLowerLeftY, _
													  iNumColumns, _
													  iNumRows, _
													  sOrientation, _
													  dWidth, _
													  cs)

				If Not newlayer Is Nothing Then

					' The layer is released before its dataset, and the returned handle is not
					' used afterwards.
					newlayer.ActiveLayer.Dispose()
					newlayer.Dataset.Dispose()

					' The transaction log has no input name for this tool, only the output name
					' and the outcome.
					GeneralConstants.WriteTransactionLogEntry(sEpithet, "", sOutFName, True, "", "")

					sWarningMsgFName = cmU_WarningOperationCompleted
					GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

					sWarningMsgFName = Done
					GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

					Return 0
				Else
					' A Nothing result from the generator is recorded as a failed transaction
					' before the error text is logged.
					GeneralConstants.WriteTransactionLogEntry(sEpithet, "", sOutFName, False, "", "")

					'Output an error message.
					sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMessage
					GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

					sWarningMsgFName = Done
					GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

					Return 1
				End If
			Else
				' Reached when the licence gate or the overwrite check refused; sUserMessage holds
				' the reason.
				sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMessage
				GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

				sWarningMsgFName = Done
				GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

				Return 1
			End If

		Catch exc As Exception 'Catch #1

			' Exceptions, including those from the reference dataset or the generator, end as a
			' logged message and a return of 1.
			GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetNewLine(), sEpithet, True)

			Return 1

		Finally 'Catch #1
			' Releases the reference dataset on every exit, including the early Returns for a
			' missing reference or an unknown tile type.
			ReleaseDataset(reader2)
		End Try ' Try #1 that started this block of Catches at the top of this procedure.

	End Function
#End Region

    ''' <summary>
    ''' Fills each polygon of the input dataset with square grid cells through FeatureGenerator,
    ''' following the same open, validate, licence, overwrite and generate sequence as the tile
    ''' tools.
    ''' </summary>
    Public Function SquareGridsInPolygons(sInDatasetName As String, _
                                          sOutFName As String, _
                                          sAngleFrom As String, _
                                          Optional ByVal dCellSize As Double = 0.0, _
                                          Optional ByVal sCellSizeField As String = "", _
                                          Optional ByVal dAngle As Double = 0.0, _
                                          Optional ByVal sAngleField As String = "", _
                                          Optional ByVal bInsideOnly As Boolean = False) As Integer

        ' Log and transaction tag for this function.
        Dim sEpithet As String = "SquareGridsInPolygons"

        Const OriginalErrorMessage As String = "Error creating output."
        Dim sProcName As String = "SquareGridsInPolygons"
        Dim sErrorMessageFName As String = cmE_UnexpectedProcessingError

        Dim bOKToContinue As Boolean
        Dim bInputVector As Boolean = False
        Dim bInflowPolys As Boolean = False
        ' Kept outside the Try so the Finally block can release the input dataset on every exit.
        Dim inDs As DatasetHandle = Nothing

        Try		'Try #1

            Dim sUserMsgFName As String = String.Empty
            Dim sWarningMsgFName As String

            'Create the input   polygons layer.
            ' The input must open and hold polygons. Either failure returns 1 before the licence
            ' check, with no metadata written.
            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")

            If inDs Is Nothing Then
                sWarningMsgFName = "THE INPUT DATASET IS UNREADABLE." & NativeMethods.GetNewLine()
                Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
                Return 1
            End If

            ' Anything DatasetKind.GetDatasetType reports as other than Polygon is refused here,
            ' so the generator only ever receives polygon layers.
            If DatasetKind.GetDatasetType(inDs) <> cyvoVoGeoTypeExpected.Polygon Then
                sWarningMsgFName = "THE INPUT DATASET MUST BE POLYGONAL." & NativeMethods.GetNewLine()
                Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
                Return 1
            End If

            ' This licence gate differs from the tile tools: with a non-full licence and an
            ' extension present, the run is allowed only for small inputs; without an extension it
            ' stops.
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bNotified As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sUserMsgFName = StringDecoder.Decode(55714)
                bOKToContinue = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then

                    ' GetFeatureCount(1) asks OGR for an exact count even when that is costly;
                    ' exactly 100 polygons passes, while 101 stops the run with a message.
                    If (inDs.ActiveLayer.GetFeatureCount(1) > 100) Then
                        sUserMsgFName = "There are too many polygons in the input dataset to run this TGWOut module in the trial mode. This software is only for Federal and State Government use." & vbCrLf
                        bOKToContinue = False

                    Else

                        bOKToContinue = True
                    End If
                Else
                    ' A non-full licence with no extension stops here with the no-sub-module
                    ' message.
                    sUserMsgFName = cmU_NoSubModuleLicence_ErrNum & vbCrLf
                    bOKToContinue = False
                End If
            Else
                bOKToContinue = True
            End If

            If (bOKToContinue) Then

                ' Runs only if the licence passed; an existing output is never replaced.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserMsgFName = cmE_ErrorOverWrite & vbCrLf
                    bOKToContinue = False
                Else
                    bOKToContinue = True
                End If
            End If

            Dim bOffSet As Boolean

            ' Runs before the final branch regardless of bOKToContinue.
            bOffSet = EnvironmentSetup.InitializeEnvironment()
            bOffSet = EnvironmentSetup.InitializeEnvironment()


            If (bOKToContinue) Then

                sWarningMsgFName = "Operation in progress."
                GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                Dim newlayer As DatasetHandle

                ' Both the fixed cell size and the cell-size field name, and both the angle and
                ' the angle field, are forwarded unchanged; sAngleFrom and bInsideOnly also pass
                ' straight through to the generator.
                newlayer = FeatureGenerator.CreateSquareGridsInPolygons(inDs, _
                                                    sOutFName, _
                                                    sCellSizeField, _
                                                    dCellSize, _
                                                    sAngleFrom, _
                                                    dAngle, _
                                                    sAngleField, _
                                                    bInsideOnly)

                If Not newlayer Is Nothing Then

                    ' The returned layer and its dataset are released at once; only the written
                    ' output matters to the caller.
                    newlayer.ActiveLayer.Dispose()
                    newlayer.Dataset.Dispose()

                    ' Unlike the tile tools, this entry records the input dataset name alongside
                    ' the output.
                    GeneralConstants.WriteTransactionLogEntry(sEpithet, sInDatasetName, sOutFName, True, "", "")

                    sWarningMsgFName = cmU_WarningOperationCompleted
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                    sWarningMsgFName = Done
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sEpithet, sInDatasetName, sOutFName, False, "", "")

                    ' Every path that reaches the generator leaves sUserMsgFName empty, so a
                    ' generator failure logs only the generic could-not-complete text.
                    sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMsgFName
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                    sWarningMsgFName = Done
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                    Return 1
                End If
            Else

                ' Reached after a licence refusal, a feature-count refusal or an existing output;
                ' sUserMsgFName carries the specific reason.
                sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMsgFName
                GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                sWarningMsgFName = Done
                GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                Return 1
            End If

        Catch exc As Exception 'Catch #1

            ' An exception ends the run with its message logged and a return of 1, with no
            ' transaction-log entry.
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetNewLine(), sEpithet, True)

            Return 1

        Finally 'Catch #1
            ' Releases the input dataset after every exit, including the unreadable and
            ' non-polygonal early returns.
            ReleaseDataset(inDs)
        End Try ' Try #1 that started this block of Catches at the top of this procedure.

    End Function
    ''' <summary>
    ''' Places a regular grid of points inside each input polygon, using a spacing and angle given
    ''' either as values or as field names.
    ''' </summary>
    Public Function PointGridsInPolygons(sInDatasetName As String, _
                                         sOutFName As String, _
                                         sAngleFrom As String, _
                                         Optional ByVal dDistance As Double = 0.0, _
                                         Optional ByVal sDistanceField As String = "", _
                                         Optional ByVal dAngle As Double = 0.0, _
                                         Optional ByVal sAngleField As String = "") As Integer

        ' Log and transaction tag for this function.
        Dim sEpithet As String = "PointGridsInPolygons"

        Const OriginalErrorMessage As String = "Error creating output."
        Dim sProcName As String = "PointGridsInPolygons"
        Dim sErrorMessageFName As String = cmE_UnexpectedProcessingError

        Dim bOKToContinue As Boolean
        Dim bInputVector As Boolean = False
        Dim bInflowPolys As Boolean = False
        Dim inDs As DatasetHandle = Nothing

        Try		'Try #1

            Dim sUserMsgFName As String = String.Empty
            Dim sWarningMsgFName As String

            'Create the input   polygons layer.
            ' The input must open and be polygonal. Either failure returns 1 before the licence
            ' check.
            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")

            ' An input that fails to open stops the run before the licence gate.
            If inDs Is Nothing Then
                sWarningMsgFName = "THE INPUT DATASET IS UNREADABLE." & NativeMethods.GetNewLine()
                Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
                Return 1
            End If

            If DatasetKind.GetDatasetType(inDs) <> cyvoVoGeoTypeExpected.Polygon Then
                sWarningMsgFName = "THE INPUT DATASET MUST BE POLYGONAL." & NativeMethods.GetNewLine()
                Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
                Return 1
            End If

            LicenseChecker.RefreshLicense()
            ' Same licence gate as the other polygon tools, including the 100-feature limit under
            ' a non-full licence with an extension.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bNotified As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sUserMsgFName = StringDecoder.Decode(55714)
                bOKToContinue = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then

                    ' The count is forced to be exact; for example, 100 polygons passes and 101
                    ' stops the run.
                    If (inDs.ActiveLayer.GetFeatureCount(1) > 100) Then
                        sUserMsgFName = "There are too many polygons in the input dataset to run this TGWOut module in the trial mode. This software is only for Federal and State Government use." & vbCrLf
                        bOKToContinue = False

                    Else

                        bOKToContinue = True
                    End If
                Else
                    ' A non-full licence without an extension stops here.
                    sUserMsgFName = cmU_NoSubModuleLicence_ErrNum & vbCrLf
                    bOKToContinue = False
                End If
            Else
                bOKToContinue = True
            End If

            If (bOKToContinue) Then

                ' An existing output stops the run instead of being overwritten.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserMsgFName = cmE_ErrorOverWrite & vbCrLf
                    bOKToContinue = False
                Else
                    bOKToContinue = True
                End If
            End If

            Dim bOffSet As Boolean

            ' Runs before the final branch on every path that gets this far.
            bOffSet = EnvironmentSetup.InitializeEnvironment()
            bOffSet = EnvironmentSetup.InitializeEnvironment()


            If (bOKToContinue) Then

                sWarningMsgFName = "Operation in progress."
                GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                Dim newlayer As DatasetHandle

                ' The distance value and distance field, and the angle value and angle field, are
                ' all forwarded; the generator decides which of each pair is used.
                newlayer = FeatureGenerator.CreatePointsGridInPolygons(inDs, _
                                                    sOutFName, _
                                                    sDistanceField, _
                                                    dDistance, _
                                                    sAngleFrom, _
                                                    dAngle, _
                                                    sAngleField)

                If Not newlayer Is Nothing Then

                    newlayer.ActiveLayer.Dispose()
                    newlayer.Dataset.Dispose()

                    ' The success entry records both the input and the output dataset names.
                    GeneralConstants.WriteTransactionLogEntry(sEpithet, sInDatasetName, sOutFName, True, "", "")

                    sWarningMsgFName = cmU_WarningOperationCompleted
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                    sWarningMsgFName = Done
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sEpithet, sInDatasetName, sOutFName, False, "", "")

                    ' sUserMsgFName is empty on every path that reaches the generator, so only the
                    ' generic failure text is logged.
                    sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMsgFName
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                    sWarningMsgFName = Done
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                    Return 1
                End If
            Else

                ' The refusal reason from the licence or overwrite check is appended to the
                ' could-not-complete text.
                sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMsgFName
                GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                sWarningMsgFName = Done
                GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                Return 1
            End If

        Catch exc As Exception 'Catch #1

            ' Exceptions are logged by message only and turned into a return of 1.
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetNewLine(), sEpithet, True)

            Return 1

        Finally 'Catch #1
            ' Releases the input dataset on every exit from the Try.
            ReleaseDataset(inDs)
        End Try ' Try #1 that started this block of Catches at the top of this procedure.

    End Function

    ''' <summary>
    ''' Places a given number of points evenly inside each polygon, taken as a count or a field,
    ''' with an angle and a minimum distance from the boundary.
    ''' </summary>
    Public Function UniformPointsInPolygons(sInDatasetName As String, _
                                         sOutFName As String, _
                                         sAngleFrom As String, _
                                         Optional ByVal iNumberPoints As Integer = 0, _
                                         Optional ByVal sNumberPointsField As String = "", _
                                         Optional ByVal dAngle As Double = 0.0, _
                                         Optional ByVal sAngleField As String = "",
                                         Optional ByVal dMinDistanceToBoundary As Double = 0.0) As Integer

        ' Log and transaction tag for this function.
        Dim sEpithet As String = "UniformPointsInPolygons"

        Const OriginalErrorMessage As String = "Error creating output."
        Dim sProcName As String = "UniformPointsInPolygons"
        Dim sErrorMessageFName As String = cmE_UnexpectedProcessingError

        Dim bOKToContinue As Boolean
        Dim bInputVector As Boolean = False
        Dim bInflowPolys As Boolean = False
        Dim inDs As DatasetHandle = Nothing

        Try		'Try #1

            Dim sUserMsgFName As String = String.Empty
            Dim sWarningMsgFName As String

            'Create the input   polygons layer.
            ' The input must open and be polygonal. Either failure returns 1 before the licence
            ' check.
            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")

            ' An unreadable input stops the run before the licence gate.
            If inDs Is Nothing Then
                sWarningMsgFName = "THE INPUT DATASET IS UNREADABLE." & NativeMethods.GetNewLine()
                Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
                Return 1
            End If
            ' Only polygon input is accepted; other geometry types return 1 here.
            If DatasetKind.GetDatasetType(inDs) <> cyvoVoGeoTypeExpected.Polygon Then
                sWarningMsgFName = "THE INPUT DATASET MUST BE POLYGONAL." & NativeMethods.GetNewLine()
                Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)

                Return 1
            End If

            LicenseChecker.RefreshLicense()
            ' Same licence gate as the other polygon tools.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bNotified As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sUserMsgFName = StringDecoder.Decode(55714)
                bOKToContinue = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then

                    ' With a non-full licence and an extension, more than 100 features, counted
                    ' exactly, stops the run.
                    If (inDs.ActiveLayer.GetFeatureCount(1) > 100) Then
                        sUserMsgFName = "There are too many polygons in the input dataset to run this TGWOut module in the trial mode. This software is only for Federal and State Government use." & vbCrLf
                        bOKToContinue = False

                    Else

                        bOKToContinue = True
                    End If
                Else
                    ' A non-full licence without an extension stops with the no-sub-module
                    ' message.
                    sUserMsgFName = cmU_NoSubModuleLicence_ErrNum & vbCrLf
                    bOKToContinue = False
                End If
            Else
                bOKToContinue = True
            End If

            If (bOKToContinue) Then

                ' An existing output blocks the run.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserMsgFName = cmE_ErrorOverWrite & vbCrLf
                    bOKToContinue = False
                Else
                    bOKToContinue = True
                End If
            End If

            Dim bOffSet As Boolean

            ' Runs whether or not the checks above passed.
            bOffSet = EnvironmentSetup.InitializeEnvironment()
            bOffSet = EnvironmentSetup.InitializeEnvironment()


            If (bOKToContinue) Then

                sWarningMsgFName = "Operation in progress."
                GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                Dim newlayer As DatasetHandle

                ' The point count and its field, the angle and its field, and the minimum boundary
                ' distance are all forwarded unchanged to the generator.
                newlayer = FeatureGenerator.CreatePointsUniformlyInPolygons(inDs, _
                                                    sOutFName, _
                                                    sNumberPointsField, _
                                                    iNumberPoints, _
                                                    sAngleFrom, _
                                                    dAngle, _
                                                    sAngleField,
                                                    dMinDistanceToBoundary)

                If Not newlayer Is Nothing Then

                    newlayer.ActiveLayer.Dispose()
                    newlayer.Dataset.Dispose()

                    ' Records a successful transaction with the input and output names.
                    GeneralConstants.WriteTransactionLogEntry(sEpithet, sInDatasetName, sOutFName, True, "", "")

                    sWarningMsgFName = cmU_WarningOperationCompleted
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                    sWarningMsgFName = Done
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sEpithet, sInDatasetName, sOutFName, False, "", "")

                    ' sUserMsgFName is always empty by the time the generator has run, so a
                    ' failure here logs only the generic message.
                    sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMsgFName
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                    sWarningMsgFName = Done
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                    Return 1
                End If
            Else

                ' Logs the licence, feature-count or overwrite reason for the refusal.
                sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMsgFName
                GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                sWarningMsgFName = Done
                GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                Return 1
            End If

        Catch exc As Exception 'Catch #1

            ' Exceptions become a logged message and a return of 1.
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetNewLine(), sEpithet, True)

            Return 1

        Finally 'Catch #1
            ' Releases the input dataset after every exit, including the early returns.
            ReleaseDataset(inDs)
    End Try ' Try #1 that started this block of Catches at the top of this procedure.

    End Function

    ''' <summary>
    ''' Places random points inside each polygon, using a count or count field and minimum spacings
    ''' between points and from the boundary, each given as a value or a field.
    ''' </summary>
    Public Function RandomPointsInPolygons(sInDatasetName As String, _
                                         sOutFName As String, _
                                         Optional ByVal iNumberPoints As Integer = 0, _
                                         Optional ByVal sNumberPointsField As String = "", _
                                         Optional ByVal dMinDistanceBetween As Double = 0.0, _
                                         Optional ByVal dMinDistanceToBoundary As Double = 0.0, _
                                         Optional ByVal sBetweenField As String = "", _
                                         Optional ByVal sBoundaryField As String = "") As Integer

        ' Log and transaction tag for this function.
        Dim sEpithet As String = "RandomPointsInPolygons"

        Const OriginalErrorMessage As String = "Error creating output."
        Dim sProcName As String = "RandomPointsInPolygons"
        Dim sErrorMessageFName As String = cmE_UnexpectedProcessingError

        Dim bOKToContinue As Boolean
        Dim bInputVector As Boolean = False
        Dim bInflowPolys As Boolean = False
        Dim inDs As DatasetHandle = Nothing

        Try		'Try #1

            Dim sUserMsgFName As String = String.Empty
            Dim sWarningMsgFName As String

            'Create the input   polygons layer.
            ' The input must open and be polygonal. Either failure returns 1 before the licence
            ' check.
            inDs = DatasetHandle.OpenDataset(sInDatasetName, "")

            ' An unreadable input stops the run before the licence gate.
            If inDs Is Nothing Then
                sWarningMsgFName = "THE INPUT DATASET IS UNREADABLE." & NativeMethods.GetNewLine()
                Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
                Return 1
            End If

            ' Non-polygonal input is refused with 1.
            If DatasetKind.GetDatasetType(inDs) <> cyvoVoGeoTypeExpected.Polygon Then
                sWarningMsgFName = "THE INPUT DATASET MUST BE POLYGONAL." & NativeMethods.GetNewLine()
                Dim bOk As Boolean = GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, False)
                Return 1
            End If

            LicenseChecker.RefreshLicense()
            ' Same licence gate as the other polygon tools.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                Dim bNotified As Boolean = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sUserMsgFName = StringDecoder.Decode(55714)
                bOKToContinue = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then

                    ' Under a non-full licence with an extension, an exact count above 100
                    ' features stops the run; 100 or fewer continue.
                    If (inDs.ActiveLayer.GetFeatureCount(1) > 100) Then
                        sUserMsgFName = "There are too many polygons in the input dataset to run this TGWOut module in the trial mode. This software is only for Federal and State Government use." & vbCrLf
                        bOKToContinue = False

                    Else

                        bOKToContinue = True
                    End If
                Else
                    ' A non-full licence without an extension stops here.
                    sUserMsgFName = cmU_NoSubModuleLicence_ErrNum & vbCrLf
                    bOKToContinue = False
                End If
            Else
                bOKToContinue = True
            End If

            If (bOKToContinue) Then

                ' An existing output stops the run rather than being overwritten.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sUserMsgFName = cmE_ErrorOverWrite & vbCrLf
                    bOKToContinue = False
                Else
                    bOKToContinue = True
                End If
            End If

            Dim bOffSet As Boolean

            ' Runs on every path that reaches this point.
            bOffSet = EnvironmentSetup.InitializeEnvironment()
            bOffSet = EnvironmentSetup.InitializeEnvironment()

            If (bOKToContinue) Then

                sWarningMsgFName = "Operation in progress."
                GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                Dim newlayer As DatasetHandle

                ' Count, spacing and boundary values, together with their field names, go to the
                ' generator; the last argument is a fixed 100000 supplied by this wrapper rather
                ' than by the caller.
                newlayer = FeatureGenerator.CreatePointsRandomlyInPolygons(inDs, _
                                                    sOutFName, _
                                                    sNumberPointsField, _
                                                    iNumberPoints, _
                                                    dMinDistanceBetween, _
                                                    dMinDistanceToBoundary, _
                                                    sBetweenField, _
                                                    sBoundaryField, _
                                                    100000)

                If Not newlayer Is Nothing Then

                    newlayer.ActiveLayer.Dispose()
                    newlayer.Dataset.Dispose()

                    ' Records the input and output names for a successful run.
                    GeneralConstants.WriteTransactionLogEntry(sEpithet, sInDatasetName, sOutFName, True, "", "")

                    sWarningMsgFName = cmU_WarningOperationCompleted
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                    sWarningMsgFName = Done
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                    Return 0
                Else
                    GeneralConstants.WriteTransactionLogEntry(sEpithet, sInDatasetName, sOutFName, False, "", "")

                    ' No reason text is set on the paths that reach the generator, so only the
                    ' generic failure text is logged.
                    sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMsgFName
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                    sWarningMsgFName = Done
                    GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                    Return 1
                End If
            Else

                ' Appends the reason set by the licence or overwrite check.
                sWarningMsgFName = cmU_CouldNotComplete_ErrNum & sUserMsgFName
                GeneralConstants.WriteToLogFile(sWarningMsgFName, sEpithet, True)

                sWarningMsgFName = Done
                GeneralConstants.WriteToLogFile(sWarningMsgFName, "", False)

                Return 1
            End If

        Catch exc As Exception 'Catch #1

            ' Exceptions become a logged message and a return of 1.
            GeneralConstants.WriteToLogFile(exc.Message & NativeMethods.GetNewLine(), sEpithet, True)

            Return 1

        Finally 'Catch #1
            ' Releases the input dataset on every exit, including the early returns for unreadable
            ' or non-polygonal input.
            ReleaseDataset(inDs)
    End Try ' Try #1 that started this block of Catches at the top of this procedure.

    End Function

End Class
End Namespace
