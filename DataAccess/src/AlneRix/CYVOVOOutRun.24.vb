' Runs two geoprocessing steps on a vector dataset, each through the same fixed sequence of checks
' before calling a worker. Each public function opens the input, checks its geometry type, checks
' the license state, refuses an output name that already exists, then calls the worker and writes
' the log and transaction entries. Every check or worker failure returns 1 and success returns 0.
' The input handle is released in a Finally block on every path, while the output handle is closed
' as soon as the worker returns it.
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

#Region "Enums and StreamClassification classes"
	''' <summary>
	''' Members take the values 0, 1 and 2 in declaration order, so reordering them changes any
	''' stored or compared integer value.
	''' </summary>
	Public Enum StreamClassification
		Shreve
		Strahler
		ClassicOrder
	End Enum
#End Region

#Region "Structures"
#End Region

#Region "Variables"
#End Region
	''' <summary>
	''' Splits each input polygon into a new dataset. The count comes from iNumberSubdivisions or
	''' from the field named in sNumberSubdivisionsField, and sFieldListToProp lists the attributes
	''' carried over.
	''' </summary>
	Public Function SubdividePolygons(ByVal sInDatasetName As String, ByVal sOutFName As String, Optional ByVal iNumberSubdivisions As Integer = 0, Optional ByVal sNumberSubdivisionsField As String = "", Optional ByVal sFieldListToProp As String = "") As Integer
		Dim cThisProcedure As String = "SubdividePolygons"

		Dim bFail As Boolean = False
		Dim sMessage As String
		Dim bReturn As Boolean
		Dim eInLayer As DatasetHandle = Nothing

		Try
			Dim eOutLayer As DatasetHandle = Nothing
			Dim sReturn As String

			Dim bCanRun As Boolean = False
			Dim lFeatureCount As Long

			sMessage = String.Empty

			' An early Return here still passes through the Finally block, which releases
			' eInLayer.
			eInLayer = DatasetHandle.OpenDataset(sInDatasetName, "")
			If eInLayer Is Nothing Then
				sReturn = "Could not find the input dataset." & NativeMethods.GetNewLine()
				GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, False)
				Return 1
			End If

			' The geometry check comes before any license work, so a wrong input type is rejected
			' without touching the license.
			If DatasetKind.GetGeometryType(eInLayer) = "Polygon" Then
			Else
				sReturn = "The input is not a Polygon dataset." & NativeMethods.GetNewLine()
				bReturn = GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, False)
				Return 1
			End If

			' Refreshes the license before the sum below is read, so the check sees the current
			' state.
			LicenseChecker.RefreshLicense()

			' The weighted sum must equal exactly 10. Any other value reports a license problem
			' and sets bFail, which skips all later checks and the worker.
			If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10 Then
			Else
				bCanRun = LicenseChecker.ReportLicenseProblem("FlowDirection")
				sMessage = "Flow Direction limits."
				bFail = True
			End If

			If Not (bFail) Then
				' A full license has no limit. Otherwise, with the extension, up to 100 features
				' pass, so 100 runs and 101 fails; without the extension the run is refused
				' whatever the count.
				If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
					If LicenseState.HasExtension Then
						lFeatureCount = eInLayer.ActiveLayer.GetFeatureCount(1)
						If lFeatureCount > 100 Then
							sMessage = "Unlimited processing this dataset is not allowed during the alpha test period."
							bFail = True
						End If
					Else
						sMessage = "Unlimited processing this dataset is not allowed with a custom-level license."
						bFail = True
					End If
				Else
				End If
			Else
			End If

			If Not (bFail) Then
				' OutputExists also returns True for a blank name and for an existing layer inside
				' a container, so both are refused here.
				If DatasetHandle.OutputExists(sOutFName) Then
					sMessage = "Invalid output dataset."
					bFail = True
				Else
				End If
			Else
			End If

			' Runs whether or not a check has already failed.
			bReturn = EnvironmentSetup.InitializeEnvironment()
			bReturn = EnvironmentSetup.InitializeEnvironment()

			If Not (bFail) Then
				sReturn = "Interpolate the Filled DEM"
				bReturn = GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, True)

				' Turns the requested field list into names from the input layer, with "None"
				' passed as the fallback text.
				Dim lstFieldsToProp As List(Of String) = UpdateRuleParser.ParseFieldList(eInLayer, sFieldListToProp, "None")
				eOutLayer = PolygonTools.SubdividePolygons(eInLayer, sOutFName, sNumberSubdivisionsField, iNumberSubdivisions, lstFieldsToProp)

				If Not (eOutLayer Is Nothing) Then
					' The layer is disposed before its data source, which flushes the written
					' features to disk.
					eOutLayer.ActiveLayer.Dispose()
					eOutLayer.Dataset.Dispose()
					' The transaction log gets one entry per worker call, with its success flag;
					' runs stopped by a check write none.
					GeneralConstants.WriteTransactionLogEntry(cThisProcedure, sInDatasetName, sOutFName, True, "", "")
					sReturn = "Done."
					bReturn = GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, True)
					sReturn = ""
					' Writes an entry with no procedure name after the final message of the run.
					GeneralConstants.WriteToLogFile(sReturn, "", False)
					Return 0
				Else
					GeneralConstants.WriteTransactionLogEntry(cThisProcedure, sInDatasetName, sOutFName, False, "", "")
					sReturn = "Error: " & sMessage
					bReturn = GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, True)
					sReturn = ""
					GeneralConstants.WriteToLogFile(sReturn, "", False)
					Return 1
				End If
			Else
				sReturn = "Error: " & sMessage
				GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, True)
				sReturn = ""
				bReturn = GeneralConstants.WriteToLogFile(sReturn, "", False)
				Return 1
			End If

		Catch ex As Exception
			Dim sTemp As String
			sTemp = ex.Message & NativeMethods.GetNewLine()
			bReturn = GeneralConstants.WriteToLogFile(sTemp, cThisProcedure, True)
			Return 1

		Finally
			' Releases the input handle on every exit path; the output handle was already disposed
			' above.
			ReleaseDataset(eInLayer)
		End Try

	End Function
	''' <summary>
	''' Follows the same sequence of checks as SubdividePolygons, but requires a Point input and
	''' builds Voronoi edges as lines, with dCutOff passed to the worker.
	''' </summary>
	Public Function ConnectNaturalNeighbors(ByVal sInDatasetName As String, ByVal sOutFName As String, Optional ByVal dCutOff As Double = 0.0) As Integer
		Dim cThisProcedure As String = "ConnectNaturalNeighbors"

		Dim bFail As Boolean = False
		Dim sMessage As String
		Dim bReturn As Boolean
		Dim eInLayer As DatasetHandle = Nothing

		Try
			Dim eOutLayer As DatasetHandle = Nothing
			Dim sReturn As String

			Dim bCanRun As Boolean = False
			Dim lFeatureCount As Long

			sMessage = String.Empty

			eInLayer = DatasetHandle.OpenDataset(sInDatasetName, "")
			If eInLayer Is Nothing Then
				sReturn = "Could not find the input dataset." & NativeMethods.GetNewLine()
				bReturn = GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, False)
				Return 1
			End If

			If DatasetKind.GetGeometryType(eInLayer) = "Point" Then
			Else
				sReturn = "The input is not a Point dataset." & NativeMethods.GetNewLine()
				bReturn = GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, False)
				Return 1
			End If

			LicenseChecker.RefreshLicense()

			If 2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10 Then
			Else
				bCanRun = LicenseChecker.ReportLicenseProblem("FlowDirection")
				sMessage = "Flow Direction limits."
				bFail = True
			End If

			If Not (bFail) Then
				If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
					If LicenseState.HasExtension Then
						lFeatureCount = eInLayer.ActiveLayer.GetFeatureCount(1)
						If lFeatureCount > 100 Then
							sMessage = "Unlimited processing this dataset is not allowed during the alpha test period."
							bFail = True
						End If
					Else
						sMessage = "Unlimited processing this dataset is not allowed with a custom-level license."
						bFail = True
					End If
				Else
				End If
			Else
			End If

			If Not (bFail) Then
				If DatasetHandle.OutputExists(sOutFName) Then
					sMessage = "Invalid output dataset."
					bFail = True
				Else
				End If
			Else
			End If

			bReturn = EnvironmentSetup.InitializeEnvironment()
			bReturn = EnvironmentSetup.InitializeEnvironment()

			If Not (bFail) Then
				sReturn = "Interpolate the Filled DEM"
				bReturn = GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, True)

				' A Nothing result from the worker leads to the failure branch, which writes a
				' failed transaction entry.
				eOutLayer = AttributeTransferTool.VoronoiDiagramToLines(eInLayer, sOutFName, dCutOff)

				If Not (eOutLayer Is Nothing) Then
					eOutLayer.ActiveLayer.Dispose()
					eOutLayer.Dataset.Dispose()
					GeneralConstants.WriteTransactionLogEntry(cThisProcedure, sInDatasetName, sOutFName, True, "", "")
					sReturn = "Done."
					GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, True)
					sReturn = ""
					bReturn = GeneralConstants.WriteToLogFile(sReturn, "", False)
					Return 0
				Else
					GeneralConstants.WriteTransactionLogEntry(cThisProcedure, sInDatasetName, sOutFName, False, "", "")
					sReturn = "Error: " & sMessage
					GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, True)
					sReturn = ""
					bReturn = GeneralConstants.WriteToLogFile(sReturn, "", False)
					Return 1
				End If
			Else
				sReturn = "Error: " & sMessage
				GeneralConstants.WriteToLogFile(sReturn, cThisProcedure, True)
				sReturn = ""
				bReturn = GeneralConstants.WriteToLogFile(sReturn, "", False)
				Return 1
			End If

		Catch ex As Exception
			Dim sTemp As String
			sTemp = ex.Message & NativeMethods.GetNewLine()
			bReturn = GeneralConstants.WriteToLogFile(sTemp, cThisProcedure, True)
			Return 1

		Finally
			' Releases the input handle here as well, including after the early type and open
			' failures.
			ReleaseDataset(eInLayer)
		End Try

	End Function

#Region "Utilities"
#End Region

#Region "Private Procedures"
#End Region

End Class
End Namespace
