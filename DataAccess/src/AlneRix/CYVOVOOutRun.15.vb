' Runs polyline operations on a named input dataset and writes the result to a named output:
' flipping Z, generalizing, densifying, three kinds of smoothing, cleaning, and ZM-to-2D
' conversion. Each method returns 0 when the worker produced an output and 1 on every other
' outcome. The methods share no fields. Each one works through the same sequence: open the input,
' check its type and parameters, refresh and test licensing, refuse an existing output, initialize
' the environment, then hand the open handle to a worker in DistanceSelectors, GeoprocessingTools
' or StateCopyModule. Every outcome is logged through GeneralConstants, and the input handle goes
' to ReleaseDataset in a Finally block on every exit.
#Region "Imports statements"

Option Strict On
Option Explicit On

Imports System
Imports System.Data
Imports System.Security
Imports MelroDor
Imports GalneVio
Imports RalleTra
Imports DataAccess

#End Region

Namespace AlneRix

    Partial Public Class CYVOVOOutRun

#Region "Members"

#End Region 'Members

#Region "Properties"
#End Region 'Properties

#Region "Constructors"


#End Region 'Constructors

#Region "Public methods"

        ''' <summary>
        ''' Opens the named line dataset and passes it, with bDownSlope, to
        ''' DistanceSelectors.FlipPolylinesZ, which writes sOutFName. bDownSlope is passed through
        ''' untouched, so its meaning is decided entirely by the worker. A non-Nothing handle from
        ''' the worker is the only path to 0. Refusals, worker failures and exceptions all return 1.
        ''' </summary>
        Public Function FlipPolylinesZ(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal bDownSlope As Boolean) As Integer
            Const sProcName As String = "FlipPolylinesZ"
            Const sParam As String = ""
            ' sParam is empty, so the begin line is just cModNameP, the procedure name and "(): ".
            ' Every log line and transaction entry from this method is tagged with it.
            Const sBeginLine As String = cModNameP + sProcName + "(): " + sParam
            Const sEndLine As String = cModNameP + sProcName + "(): " + cProcDone

            ' sErrDescription carries the reason for a refusal from the license and output checks
            ' down to the single "Error: " line written at the end. It is cleared again at the
            ' start of Try.
            Dim sErrDescription As String = String.Empty
            Dim bRes As Boolean
            Dim sMsg As String

            Dim bCheckS As Boolean = False
            Dim bCheckL As Boolean = False
            Dim bContinue As Boolean
            Dim bOK As Boolean
            Dim lFeatCount As Long
            ' The handle is declared outside Try and starts as Nothing, so Finally can reach it
            ' even when OpenDataset throws before anything is assigned.
            Dim pInTL As DatasetHandle = Nothing

            Try

                sErrDescription = ""

                ' The input is opened before any licensing work, so a missing dataset is reported
                ' without touching the license calls. Every method in this class passes an empty
                ' string as the second argument.
                pInTL = DatasetHandle.OpenDataset(sInDatasetName, "")
                If pInTL Is Nothing Then
                    ' Opening and type failures return before licensing runs. They write no
                    ' WriteTransactionLogEntry record and no cProcDone line, and the native error text is
                    ' appended to explain why the dataset could not be read.
                    sMsg = cTopolayerNotInit + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If

                ' Only a dataset whose type equals cTopolayerTypeLine goes on. Any other type
                ' returns 1 here, with the native error text appended to cTopolayerNotLine.
                If (DatasetKind.GetDatasetType(pInTL) <> cTopolayerTypeLine) Then
                    sMsg = cTopolayerNotLine + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If


                'CHECK FOR ETGWA 
                LicenseChecker.RefreshLicense()

                'CHECK THE NETWORK
                If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) <> 10) Then
                    ' Reached when the weighted sum 2 * CountBuffer(5) + CountBuffer(2) +
                    ' CountBuffer(9) is not exactly 10. For example, counts 3, 2 and 2 give 6 + 2
                    ' + 2 = 10 and take the Else branch. The run is refused here whatever
                    ' ReportLicenseProblem returns, because bContinue stays False.
                    bRes = LicenseChecker.ReportLicenseProblem(cModKeyRun)
                    ' This reason is overwritten later only if the run continues, which it cannot
                    ' from this branch, so it is what the final "Error: " line reports.
                    sErrDescription = cArcPartSInvalid
                    bContinue = False
                Else
                    ' Reached only when the weighted sum equals 10. A full license level continues
                    ' at once. Otherwise the extension flag decides, and with the extension the
                    ' input is also limited by its feature count.
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        If LicenseState.HasExtension Then
                            ' The feature count is taken on the input's active layer, called with
                            ' argument 1. It is read only on this limited-license path, so
                            ' full-license runs never count features.
                            lFeatCount = pInTL.ActiveLayer.GetFeatureCount(1)
                            ' The limit is strict: 100 features pass and 101 are refused with
                            ' cFeatureLimitExceeded. A limited license without the extension is
                            ' refused with cNetworkNotInit instead.
                            If lFeatCount > 100 Then
                                sErrDescription = cFeatureLimitExceeded
                                bContinue = False
                            Else
                                bContinue = True
                            End If
                        Else
                            sErrDescription = cNetworkNotInit
                            bContinue = False
                        End If
                    Else
                        bContinue = True
                    End If
                End If


                ' The output check runs only after licensing passed, so a license refusal reports
                ' its own reason rather than cFileAlreadyExists. An existing output is never
                ' overwritten; the run stops with code 1.
                If bContinue Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrDescription = cFileAlreadyExists
                        bContinue = False
                    Else
                        bContinue = True
                    End If
                End If

                ' Environment initialization runs before bContinue is acted on, so it happens on
                ' both the refusal path and the proceed path. Its result does not change which
                ' branch follows.
                bOK = EnvironmentSetup.InitializeEnvironment()
                bOK = EnvironmentSetup.InitializeEnvironment()

                If bContinue Then
                    ' cOpStarted is logged just before the worker call. If the next line is an
                    ' exception message rather than cOpOK or "Error:", the throw came from the
                    ' worker or from the disposal and logging after it.
                    sMsg = cOpStarted
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    ' The worker receives the already opened input handle rather than the name. A
                    ' Nothing result is the only failure signal this method gets back.
                    Dim pOutTL As DatasetHandle = DistanceSelectors.FlipPolylinesZ(pInTL, sOutFName, bDownSlope)

                    ' On success the output's active layer is disposed and then its dataset,
                    ' before anything is logged. The output handle is finished here, while the
                    ' input handle waits for Finally.
                    If pOutTL IsNot Nothing Then
                        'dispose topolayer objects
                        pOutTL.ActiveLayer.Dispose()
                        pOutTL.Dataset.Dispose()

                        ' The record takes the begin line, both dataset names, CStr(True) (which
                        ' gives "True") and two empty strings.
                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(True), "", "")
                        sMsg = cOpOK
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        ' The closing cProcDone line uses an empty prefix and False as the third
                        ' argument, unlike the status lines before it that pass sBeginLine and
                        ' True.
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 0
                    Else
                        ' The operation produced no dataset. This is recorded through WriteTransactionLogEntry
                        ' with "False", the counterpart of "True" on the success path.
                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(False), "", "")
                        ' In this method every branch that sets sErrDescription also clears
                        ' bContinue, so here it is still "" and the logged line is "Error: " with
                        ' nothing after it.
                        sMsg = "Error: " + sErrDescription
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 1
                    End If
                Else
                    ' A licensing or existence refusal writes no WriteTransactionLogEntry record. Only a run
                    ' that reached the operation is recorded, on success or failure.
                    sMsg = "Error: " + sErrDescription
                    ' sErrDescription holds the last reason set on the way here: cArcPartSInvalid,
                    ' cFeatureLimitExceeded, cNetworkNotInit or cFileAlreadyExists.
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    sMsg = cProcDone
                    bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If


            Catch ex As Exception
                ' Any exception ends here, whether it came from opening, licensing, the existence
                ' check or the worker. It is logged with the native error text and returns 1. This
                ' path writes no transaction entry and no cProcDone line.
                sMsg = ex.Message + NativeMethods.GetLastErrorMessage()
                bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                Return 1
            Finally
                ' Finally runs after every Return inside Try, the early ones included, so the
                ' input handle is always passed to ReleaseDataset. It is passed as Nothing when
                ' opening failed or threw.
                ReleaseDataset(pInTL)
            End Try

        End Function

        ''' <summary>
        ''' Generalizes the named line dataset by tolerance dGenTol, writing sOutFName. It shares
        ''' its worker, GenerDensifyPolylinesSmoothBZ, with DensifyPolylines; the calls differ only
        ''' in the final argument. dGenTol is not range-checked and is passed on as given.
        ''' </summary>
        Public Function GeneralizePolylines(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dGenTol As Double) As Integer
            Const sProcName As String = "GeneralizePolylines"
            Const sParam As String = ""
            Const sBeginLine As String = cModNameP + sProcName + "(): " + sParam
            Const sEndLine As String = cModNameP + sProcName + "(): " + cProcDone

            Dim sErrDescription As String = String.Empty
            Dim bRes As Boolean
            Dim sMsg As String

            Dim bCheckS As Boolean = False
            Dim bCheckL As Boolean = False
            Dim bContinue As Boolean
            Dim bOK As Boolean
            Dim pInTL As DatasetHandle = Nothing

            Try

                sErrDescription = ""

                ' The same open-then-type sequence as FlipPolylinesZ: a missing dataset or a
                ' non-line dataset returns 1 before any licensing call.
                pInTL = DatasetHandle.OpenDataset(sInDatasetName, "")
                If pInTL Is Nothing Then
                    sMsg = cTopolayerNotInit + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If

                ' The type failure is logged with False as the third argument, the same as the
                ' open failure above it.
                If (DatasetKind.GetDatasetType(pInTL) <> cTopolayerTypeLine) Then
                    sMsg = cTopolayerNotLine + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If


                'CHECK FOR ETGWA 
                LicenseChecker.RefreshLicense()

                'CHECK THE NETWORK
                If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) <> 10) Then
                    ' The license problem is reported under cModKeyRun, but its result does not
                    ' affect the outcome: this branch always refuses.
                    bRes = LicenseChecker.ReportLicenseProblem(cModKeyRun)
                    sErrDescription = cArcPartSInvalid
                    bContinue = False
                Else
                    ' Unlike FlipPolylinesZ, a limited license with the extension proceeds with no
                    ' feature count at all. sErrDescription is set to cNetworkNotInit before the
                    ' extension test, so it stays set even when the run goes ahead.
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        sErrDescription = cNetworkNotInit
                        If LicenseState.HasExtension Then
                            bContinue = True
                        Else
                            bContinue = False
                        End If
                    Else
                        bContinue = True
                    End If
                End If


                If bContinue Then
                    ' Only reached with bContinue True. An existing sOutFName replaces any earlier
                    ' reason with cFileAlreadyExists.
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrDescription = cFileAlreadyExists
                        bContinue = False
                    Else
                        bContinue = True
                    End If
                End If

                bOK = EnvironmentSetup.InitializeEnvironment()
                bOK = EnvironmentSetup.InitializeEnvironment()

                If bContinue Then
                    sMsg = cOpStarted
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    ' True as the last argument is what separates this call from the one in
                    ' DensifyPolylines, which passes False. The tolerance goes through unchanged.
                    Dim pOutTL As DatasetHandle = DistanceSelectors.GenerDensifyPolylinesSmoothBZ(pInTL, sOutFName, dGenTol, True)

                    If pOutTL IsNot Nothing Then
                        'dispose topolayer objects
                        pOutTL.ActiveLayer.Dispose()
                        pOutTL.Dataset.Dispose()

                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(True), "", "")
                        sMsg = cOpOK
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 0
                    Else
                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(False), "", "")
                        ' Because the reason was set before the extension test, a worker failure
                        ' under a limited license with the extension logs "Error: " plus
                        ' cNetworkNotInit. Under a full license the same failure logs just "Error:
                        ' ".
                        sMsg = "Error: " + sErrDescription
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 1
                    End If
                Else
                    sMsg = "Error: " + sErrDescription
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    sMsg = cProcDone
                    bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If


            Catch ex As Exception
                sMsg = ex.Message + NativeMethods.GetLastErrorMessage()
                bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                Return 1
            Finally
                ' Released on every exit, as in FlipPolylinesZ; the output handle was already
                ' disposed on the success path.
                ReleaseDataset(pInTL)
            End Try

        End Function

        ''' <summary>
        ''' Densifies the named line dataset by tolerance dDensTol, writing sOutFName. It has the
        ''' same checks as GeneralizePolylines and calls the same worker with False as the final
        ''' argument. dDensTol is passed unchecked.
        ''' </summary>
        Public Function DensifyPolylines(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dDensTol As Double) As Integer
            Const sProcName As String = "DensifyPolylines"
            Const sParam As String = ""
            Const sBeginLine As String = cModNameP + sProcName + "(): " + sParam
            Const sEndLine As String = cModNameP + sProcName + "(): " + cProcDone

            Dim sErrDescription As String = String.Empty
            Dim bRes As Boolean
            Dim sMsg As String

            Dim bCheckS As Boolean = False
            Dim bCheckL As Boolean = False
            Dim bContinue As Boolean
            Dim bOK As Boolean
            Dim pInTL As DatasetHandle = Nothing

            Try

                sErrDescription = ""

                pInTL = DatasetHandle.OpenDataset(sInDatasetName, "")
                If pInTL Is Nothing Then
                    sMsg = cTopolayerNotInit + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If

                ' As in the other line operations, the type check comes before licensing, so a
                ' wrong dataset type never reaches the license calls.
                If (DatasetKind.GetDatasetType(pInTL) <> cTopolayerTypeLine) Then
                    sMsg = cTopolayerNotLine + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If


                'CHECK FOR ETGWA 
                LicenseChecker.RefreshLicense()

                'CHECK THE NETWORK
                If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) <> 10) Then
                    bRes = LicenseChecker.ReportLicenseProblem(cModKeyRun)
                    sErrDescription = cArcPartSInvalid
                    bContinue = False
                Else
                    ' Same limited-license rule as GeneralizePolylines: extension holders continue
                    ' without a feature limit, with cNetworkNotInit left in sErrDescription.
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        sErrDescription = cNetworkNotInit
                        If LicenseState.HasExtension Then
                            bContinue = True
                        Else
                            bContinue = False
                        End If
                    Else
                        bContinue = True
                    End If
                End If


                If bContinue Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrDescription = cFileAlreadyExists
                        bContinue = False
                    Else
                        bContinue = True
                    End If
                End If

                ' Runs on every path that got past the type check, whether or not the run will
                ' proceed.
                bOK = EnvironmentSetup.InitializeEnvironment()
                bOK = EnvironmentSetup.InitializeEnvironment()

                If bContinue Then
                    sMsg = cOpStarted
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    ' False as the last argument selects densifying in the shared worker;
                    ' GeneralizePolylines passes True with its own tolerance.
                    Dim pOutTL As DatasetHandle = DistanceSelectors.GenerDensifyPolylinesSmoothBZ(pInTL, sOutFName, dDensTol, False)

                    If pOutTL IsNot Nothing Then
                        'dispose topolayer objects
                        pOutTL.ActiveLayer.Dispose()
                        pOutTL.Dataset.Dispose()

                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(True), "", "")
                        sMsg = cOpOK
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 0
                    Else
                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(False), "", "")
                        ' The worker returned Nothing. The transaction entry records "False", and
                        ' the error text is empty or cNetworkNotInit depending on the license path
                        ' taken.
                        sMsg = "Error: " + sErrDescription
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 1
                    End If
                Else
                    sMsg = "Error: " + sErrDescription
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    sMsg = cProcDone
                    bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If


            Catch ex As Exception
                sMsg = ex.Message + NativeMethods.GetLastErrorMessage()
                bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                Return 1
            Finally
                ' The input handle is released here whatever the outcome; the worker's output
                ' handle is not touched on this path.
                ReleaseDataset(pInTL)
            End Try

        End Function

        ''' <summary>
        ''' Smooths the named line dataset with cGeomSmoothedByBezier through
        ''' DistanceSelectors.InterpolatePolylinesZ, writing sOutFName. iSmoothness is clamped to a
        ''' default when out of range. The optional dDensify and dGeneralize default to 0 and are
        ''' passed through unchecked.
        ''' </summary>
        Public Function SmoothBezier(ByVal sInDatasetName As String, ByVal sOutFName As String, _
                              ByVal iSmoothness As Integer, Optional ByVal dDensify As Double = 0, Optional ByVal dGeneralize As Double = 0) As Integer
            Const sProcName As String = "SmoothBezier"
            Const sParam As String = ""
            Const sBeginLine As String = cModNameP + sProcName + "(): " + sParam
            Const sEndLine As String = cModNameP + sProcName + "(): " + cProcDone

            Dim sErrDescription As String = String.Empty
            Dim bRes As Boolean
            Dim sMsg As String

            Dim bCheckS As Boolean = False
            Dim bCheckL As Boolean = False
            Dim bContinue As Boolean
            Dim bOK As Boolean
            Dim lFeatCount As Long
            Dim pInTL As DatasetHandle = Nothing

            Try

                sErrDescription = ""

                pInTL = DatasetHandle.OpenDataset(sInDatasetName, "")
                If pInTL Is Nothing Then
                    sMsg = cTopolayerNotInit + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If

                If (DatasetKind.GetDatasetType(pInTL) <> cTopolayerTypeLine) Then
                    sMsg = cTopolayerNotLine + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If

                ' An out-of-range smoothness is logged and replaced, not refused. For example, 1
                ' or 25 becomes 3 and the run carries on, while 2 and 20 are kept. The check comes
                ' before licensing, so the warning is logged even when licensing later refuses the
                ' run.
                If iSmoothness < 2 Or iSmoothness > 20 Then
                    sMsg = cInvalidParamValue
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    iSmoothness = 3
                End If

                'CHECK FOR ETGWA 
                LicenseChecker.RefreshLicense()

                'CHECK THE NETWORK
                If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) <> 10) Then
                    bRes = LicenseChecker.ReportLicenseProblem(cModKeyRun)
                    sErrDescription = cArcPartSInvalid
                    bContinue = False
                Else
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        If LicenseState.HasExtension Then
                            ' The smoothing methods use the same 100-feature limit as
                            ' FlipPolylinesZ for limited licenses that have the extension.
                            lFeatCount = pInTL.ActiveLayer.GetFeatureCount(1)
                            If lFeatCount > 100 Then
                                sErrDescription = cFeatureLimitExceeded
                                bContinue = False
                            Else
                                bContinue = True
                            End If
                        Else
                            sErrDescription = cNetworkNotInit
                            bContinue = False
                        End If
                    Else
                        bContinue = True
                    End If
                End If


                If bContinue Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrDescription = cFileAlreadyExists
                        bContinue = False
                    Else
                        bContinue = True
                    End If
                End If

                ' Called before the bContinue branch, so refused runs call it too.
                bOK = EnvironmentSetup.InitializeEnvironment()
                bOK = EnvironmentSetup.InitializeEnvironment()

                If bContinue Then
                    sMsg = cOpStarted
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    ' iSmoothness fills both the fourth and the fifth argument here. SmoothBSpline
                    ' passes iFreedom and SmoothTSpline passes iTension in the fifth place.
                    Dim pOutTL As DatasetHandle = DistanceSelectors.InterpolatePolylinesZ(pInTL, sOutFName, cGeomSmoothedByBezier, _
                                                                               iSmoothness, iSmoothness, _
                                                                               dDensify, dGeneralize)

                    If pOutTL IsNot Nothing Then
                        'dispose topolayer objects
                        pOutTL.ActiveLayer.Dispose()
                        pOutTL.Dataset.Dispose()

                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(True), "", "")
                        sMsg = cOpOK
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 0
                    Else
                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(False), "", "")
                        ' Every reason-setting branch in this method also clears bContinue, so a
                        ' worker failure here logs "Error: " with an empty reason.
                        sMsg = "Error: " + sErrDescription
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 1
                    End If
                Else
                    sMsg = "Error: " + sErrDescription
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    sMsg = cProcDone
                    bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If


            Catch ex As Exception
                sMsg = ex.Message + NativeMethods.GetLastErrorMessage()
                bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                Return 1
            Finally
                ' The clamped iSmoothness is a local copy of a ByVal argument, so the caller's
                ' value is unchanged.
                ReleaseDataset(pInTL)
            End Try

        End Function

        ''' <summary>
        ''' Smooths with cGeomSmoothedBySpline through the same InterpolatePolylinesZ worker. It
        ''' validates two integers, iSmoothness and iFreedom, each independently clamped to its own
        ''' default.
        ''' </summary>
        Public Function SmoothBSpline(ByVal sInDatasetName As String, ByVal sOutFName As String, _
                              ByVal iSmoothness As Integer, ByVal iFreedom As Integer, _
                              Optional ByVal dDensify As Double = 0, Optional ByVal dGeneralize As Double = 0) As Integer

            Const sProcName As String = "SmoothBSpline"
            Const sParam As String = ""
            Const sBeginLine As String = cModNameP + sProcName + "(): " + sParam
            Const sEndLine As String = cModNameP + sProcName + "(): " + cProcDone

            Dim sErrDescription As String = String.Empty
            Dim bRes As Boolean
            Dim sMsg As String

            Dim bCheckS As Boolean = False
            Dim bCheckL As Boolean = False
            Dim bContinue As Boolean
            Dim bOK As Boolean
            Dim lFeatCount As Long
            Dim pInTL As DatasetHandle = Nothing

            Try

                sErrDescription = ""

                pInTL = DatasetHandle.OpenDataset(sInDatasetName, "")
                If pInTL Is Nothing Then
                    sMsg = cTopolayerNotInit + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If

                If (DatasetKind.GetDatasetType(pInTL) <> cTopolayerTypeLine) Then
                    sMsg = cTopolayerNotLine + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If

                ' The smoothness rule matches SmoothBezier: outside 2 to 20 it becomes 3.
                If iSmoothness < 2 Or iSmoothness > 20 Then
                    sMsg = cInvalidParamValue
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    iSmoothness = 3
                End If
                ' iFreedom must lie in 3 to 10, otherwise it becomes 5: 2 gives 5, 11 gives 5, 10
                ' is kept. Both checks can fire in one call, logging two lines before licensing
                ' starts.
                If iFreedom < 3 Or iFreedom > 10 Then
                    sMsg = cInvalidFreedomValue
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    iFreedom = 5
                End If


                'CHECK FOR ETGWA 
                LicenseChecker.RefreshLicense()

                'CHECK THE NETWORK
                If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) <> 10) Then
                    bRes = LicenseChecker.ReportLicenseProblem(cModKeyRun)
                    sErrDescription = cArcPartSInvalid
                    bContinue = False
                Else
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        If LicenseState.HasExtension Then
                            ' The feature count is only read after the weighted sum passed and the
                            ' license is limited with the extension.
                            lFeatCount = pInTL.ActiveLayer.GetFeatureCount(1)
                            If lFeatCount > 100 Then
                                sErrDescription = cFeatureLimitExceeded
                                bContinue = False
                            Else
                                bContinue = True
                            End If
                        Else
                            sErrDescription = cNetworkNotInit
                            bContinue = False
                        End If
                    Else
                        bContinue = True
                    End If
                End If


                If bContinue Then
                    ' Checked after licensing, so the file test runs only for a licensed run.
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrDescription = cFileAlreadyExists
                        bContinue = False
                    Else
                        bContinue = True
                    End If
                End If

                bOK = EnvironmentSetup.InitializeEnvironment()
                bOK = EnvironmentSetup.InitializeEnvironment()

                If bContinue Then
                    sMsg = cOpStarted
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    ' The fifth argument carries iFreedom after clamping, so an invalid caller
                    ' value reaches the worker as 5.
                    Dim pOutTL As DatasetHandle = DistanceSelectors.InterpolatePolylinesZ(pInTL, sOutFName, cGeomSmoothedBySpline, _
                                                                                   iSmoothness, iFreedom, _
                                                                                   dDensify, dGeneralize)

                    If pOutTL IsNot Nothing Then
                        'dispose topolayer objects
                        pOutTL.ActiveLayer.Dispose()
                        pOutTL.Dataset.Dispose()

                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(True), "", "")
                        sMsg = cOpOK
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 0
                    Else
                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(False), "", "")
                        sMsg = "Error: " + sErrDescription
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 1
                    End If
                Else
                    ' For a refused run, the reason is the last one set: a license reason, or
                    ' cFileAlreadyExists if licensing passed.
                    sMsg = "Error: " + sErrDescription
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    sMsg = cProcDone
                    bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If


            Catch ex As Exception
                sMsg = ex.Message + NativeMethods.GetLastErrorMessage()
                bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                Return 1
            Finally
                ' The input handle is released on every exit, including the early returns before
                ' licensing.
                ReleaseDataset(pInTL)
            End Try
        End Function


        ''' <summary>
        ''' Smooths with cGeomSmoothedByTension through InterpolatePolylinesZ, passing iTension in
        ''' the fifth place. Smoothness and tension are clamped independently before licensing;
        ''' dDensify and dGeneralize pass through as given.
        ''' </summary>
        Public Function SmoothTSpline(ByVal sInDatasetName As String, ByVal sOutFName As String, _
                               ByVal iSmoothness As Integer, ByVal iTension As Integer, _
                               Optional ByVal dDensify As Double = 0, Optional ByVal dGeneralize As Double = 0) As Integer

            Const sProcName As String = "SmoothTSpline"
            Const sParam As String = ""
            Const sBeginLine As String = cModNameP + sProcName + "(): " + sParam
            Const sEndLine As String = cModNameP + sProcName + "(): " + cProcDone

            Dim sErrDescription As String = String.Empty
            Dim bRes As Boolean
            Dim sMsg As String

            Dim bCheckS As Boolean = False
            Dim bCheckL As Boolean = False
            Dim bContinue As Boolean
            Dim bOK As Boolean
            Dim lFeatCount As Long
            Dim pInTL As DatasetHandle = Nothing

            Try

                sErrDescription = ""

                pInTL = DatasetHandle.OpenDataset(sInDatasetName, "")
                If pInTL Is Nothing Then
                    sMsg = cTopolayerNotInit + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If

                If (DatasetKind.GetDatasetType(pInTL) <> cTopolayerTypeLine) Then
                    sMsg = cTopolayerNotLine + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If

                ' Outside 2 to 20, smoothness becomes 3, as in the other smoothing methods.
                If iSmoothness < 2 Or iSmoothness > 20 Then
                    sMsg = cInvalidParamValue
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    iSmoothness = 3
                End If
                ' iTension must lie in 1 to 100, otherwise it becomes 10. For example, 0 becomes
                ' 10, while 1 and 100 are kept. This range differs from the freedom range in
                ' SmoothBSpline.
                If iTension < 1 Or iTension > 100 Then
                    sMsg = cInvalidTensionValue
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    iTension = 10
                End If


                'CHECK FOR ETGWA 
                LicenseChecker.RefreshLicense()

                'CHECK THE NETWORK
                If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) <> 10) Then
                    bRes = LicenseChecker.ReportLicenseProblem(cModKeyRun)
                    sErrDescription = cArcPartSInvalid
                    bContinue = False
                Else
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        If LicenseState.HasExtension Then
                            ' The limited-license feature count applies here as well; 101 features
                            ' or more refuses the run with cFeatureLimitExceeded.
                            lFeatCount = pInTL.ActiveLayer.GetFeatureCount(1)
                            If lFeatCount > 100 Then
                                sErrDescription = cFeatureLimitExceeded
                                bContinue = False
                            Else
                                bContinue = True
                            End If
                        Else
                            sErrDescription = cNetworkNotInit
                            bContinue = False
                        End If
                    Else
                        bContinue = True
                    End If
                End If


                If bContinue Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrDescription = cFileAlreadyExists
                        bContinue = False
                    Else
                        bContinue = True
                    End If
                End If

                ' Runs regardless of the outcome of the checks above.
                bOK = EnvironmentSetup.InitializeEnvironment()
                bOK = EnvironmentSetup.InitializeEnvironment()

                If bContinue Then
                    sMsg = cOpStarted
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    ' The clamped iSmoothness and iTension reach the worker, followed by the
                    ' optional densify and generalize values.
                    Dim pOutTL As DatasetHandle = DistanceSelectors.InterpolatePolylinesZ(pInTL, sOutFName, cGeomSmoothedByTension, _
                                                                               iSmoothness, iTension, dDensify, dGeneralize)

                    If pOutTL IsNot Nothing Then
                        'dispose topolayer objects
                        pOutTL.ActiveLayer.Dispose()
                        pOutTL.Dataset.Dispose()

                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(True), "", "")
                        sMsg = cOpOK
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 0
                    Else
                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(False), "", "")
                        ' Logged with an empty reason, because every earlier reason also stopped
                        ' the run.
                        sMsg = "Error: " + sErrDescription
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 1
                    End If
                Else
                    sMsg = "Error: " + sErrDescription
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    sMsg = cProcDone
                    bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If


            Catch ex As Exception
                sMsg = ex.Message + NativeMethods.GetLastErrorMessage()
                bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                Return 1
            Finally
                ' Released here after both success and failure, and after exceptions.
                ReleaseDataset(pInTL)
            End Try

        End Function


        ''' <summary>
        ''' Cleans the named line dataset with tolerance dFuzzy through
        ''' GeoprocessingTools.CleanPolylinesRMerge, passing cGeomRMergedLayer. The optional
        ''' sDuplFName and sSortField default to empty strings and are passed on as they are. None
        ''' of the three values is validated here.
        ''' </summary>
        Public Function CleanPolylines(ByVal sInDatasetName As String, ByVal sOutFName As String, _
                                       ByVal dFuzzy As Double, Optional ByVal sDuplFName As String = "", _
                                       Optional ByVal sSortField As String = "") As Integer
            Const sProcName As String = "CleanPolylines"
            Const sParam As String = ""
            Const sBeginLine As String = cModNameP + sProcName + "(): " + sParam
            Const sEndLine As String = cModNameP + sProcName + "(): " + cProcDone

            Dim sErrDescription As String = String.Empty
            Dim bRes As Boolean
            Dim sMsg As String

            Dim bCheckS As Boolean = False
            Dim bCheckL As Boolean = False
            Dim bContinue As Boolean
            Dim bOK As Boolean
            Dim lFeatCount As Long
            Dim pInTL As DatasetHandle = Nothing

            Try

                sErrDescription = ""

                pInTL = DatasetHandle.OpenDataset(sInDatasetName, "")
                If pInTL Is Nothing Then
                    sMsg = cTopolayerNotInit + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If

                ' As in the other line operations, only a line dataset goes on to licensing.
                If (DatasetKind.GetDatasetType(pInTL) <> cTopolayerTypeLine) Then
                    sMsg = cTopolayerNotLine + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If


                'CHECK FOR ETGWA 
                LicenseChecker.RefreshLicense()

                'CHECK THE NETWORK
                If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) <> 10) Then
                    bRes = LicenseChecker.ReportLicenseProblem(cModKeyRun)
                    sErrDescription = cArcPartSInvalid
                    bContinue = False
                Else
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        If LicenseState.HasExtension Then
                            ' Limited licenses with the extension are held to 100 features here,
                            ' as in FlipPolylinesZ and the smoothing methods.
                            lFeatCount = pInTL.ActiveLayer.GetFeatureCount(1)
                            If lFeatCount > 100 Then
                                sErrDescription = cFeatureLimitExceeded
                                bContinue = False
                            Else
                                bContinue = True
                            End If
                        Else
                            sErrDescription = cNetworkNotInit
                            bContinue = False
                        End If
                    Else
                        bContinue = True
                    End If
                End If


                If bContinue Then
                    ' Only sOutFName is checked for prior existence; sDuplFName is handed to the
                    ' worker without a check.
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrDescription = cFileAlreadyExists
                        bContinue = False
                    Else
                        bContinue = True
                    End If
                End If

                bOK = EnvironmentSetup.InitializeEnvironment()
                bOK = EnvironmentSetup.InitializeEnvironment()

                If bContinue Then
                    sMsg = cOpStarted
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    ' The worker receives the open input, the output name, the tolerance, both
                    ' optional strings and cGeomRMergedLayer, and returns the output handle or
                    ' Nothing.
                    Dim pOutTL As DatasetHandle = GeoprocessingTools.CleanPolylinesRMerge(pInTL, sOutFName, dFuzzy, sDuplFName, sSortField, cGeomRMergedLayer)

                    If pOutTL IsNot Nothing Then
                        'dispose topolayer objects
                        pOutTL.ActiveLayer.Dispose()
                        pOutTL.Dataset.Dispose()

                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(True), "", "")
                        sMsg = cOpOK
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 0
                    Else
                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(False), "", "")
                        ' Every reason-setting branch above also clears bContinue, so this line
                        ' carries an empty reason.
                        sMsg = "Error: " + sErrDescription
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 1
                    End If
                Else
                    sMsg = "Error: " + sErrDescription
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    sMsg = cProcDone
                    bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If


            Catch ex As Exception
                sMsg = ex.Message + NativeMethods.GetLastErrorMessage()
                bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                Return 1
            Finally
                ' Released on every exit, as in the other methods.
                ReleaseDataset(pInTL)
            End Try
        End Function


        ''' <summary>
        ''' Converts the named dataset to a 2D shape output through
        ''' StateCopyModule.Convert3DTo2DShape, passing cGeomFixM and cNetZMShpFolder. Unlike the
        ''' other methods it has no type check and no feature limit. Its licensing follows the
        ''' GeneralizePolylines pattern.
        ''' </summary>
        Public Function ShapeZMToShape(ByVal sInDatasetName As String, ByVal sOutFName As String) As Integer
            Const sProcName As String = "ShapeZMToShape"
            Const sParam As String = ""
            Const sBeginLine As String = cModNameP + sProcName + "(): " + sParam
            Const sEndLine As String = cModNameP + sProcName + "(): " + cProcDone

            Dim sErrDescription As String = String.Empty
            Dim bRes As Boolean
            Dim sMsg As String

            Dim bContinue As Boolean
            Dim bOK As Boolean
            Dim pInTL As DatasetHandle = Nothing

            Try

                pInTL = DatasetHandle.OpenDataset(sInDatasetName, "")
                ' After opening, the method goes straight to licensing, so any dataset type is
                ' accepted. sErrDescription starts as String.Empty from its declaration rather
                ' than from a reset inside Try.
                If pInTL Is Nothing Then
                    sMsg = cTopolayerNotInit + NativeMethods.GetLastErrorMessage()
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, False)
                    Return 1
                End If


                'CHECK FOR ETGWA 
                LicenseChecker.RefreshLicense()

                'CHECK THE NETWORK
                If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) <> 10) Then
                    bRes = LicenseChecker.ReportLicenseProblem(cModKeyRun)
                    sErrDescription = cArcPartSInvalid
                    bContinue = False
                Else
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        ' A limited license with the extension proceeds, with cNetworkNotInit left
                        ' in sErrDescription; without the extension the run is refused with that
                        ' reason.
                        sErrDescription = cNetworkNotInit
                        If LicenseState.HasExtension Then
                            bContinue = True
                        Else
                            bContinue = False
                        End If
                    Else
                        bContinue = True
                    End If
                End If


                If bContinue Then
                    ' An existing output refuses the run and replaces any earlier reason with
                    ' cFileAlreadyExists.
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sErrDescription = cFileAlreadyExists
                        bContinue = False
                    Else
                        bContinue = True
                    End If
                End If

                bOK = EnvironmentSetup.InitializeEnvironment()
                bOK = EnvironmentSetup.InitializeEnvironment()

                If bContinue Then
                    sMsg = cOpStarted
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    ' The conversion receives the open handle, the output name, cGeomFixM and
                    ' cNetZMShpFolder. Its result is handled like every other worker result in
                    ' this class.
                    Dim pOutTL As DatasetHandle = StateCopyModule.Convert3DTo2DShape(pInTL, sOutFName, cGeomFixM, cNetZMShpFolder)

                    If pOutTL IsNot Nothing Then
                        'dispose topolayer objects
                        pOutTL.ActiveLayer.Dispose()
                        pOutTL.Dataset.Dispose()

                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(True), "", "")
                        sMsg = cOpOK
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 0
                    Else
                        GeneralConstants.WriteTransactionLogEntry(sBeginLine, sInDatasetName, sOutFName, CStr(False), "", "")
                        ' Depending on the license path, this logs "Error: " alone or followed by
                        ' the cNetworkNotInit text.
                        sMsg = "Error: " + sErrDescription
                        bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                        sMsg = cProcDone
                        bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                        Return 1
                    End If
                Else
                    sMsg = "Error: " + sErrDescription
                    bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                    sMsg = cProcDone
                    bRes = GeneralConstants.WriteToLogFile(sMsg, "", False)
                    Return 1
                End If


            Catch ex As Exception
                sMsg = ex.Message + NativeMethods.GetLastErrorMessage()
                bRes = GeneralConstants.WriteToLogFile(sMsg, sBeginLine, True)
                Return 1
            Finally
                ' Finally releases the input handle here too, including when opening returned
                ' Nothing.
                ReleaseDataset(pInTL)
            End Try

        End Function


#End Region 'Methods

    End Class 'CYVOVOOutRun

End Namespace
