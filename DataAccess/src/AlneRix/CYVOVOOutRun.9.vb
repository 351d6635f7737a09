' Exposes dataset operations as entry points that each return 0 for success and 1 for failure:
' XmlCache.WriteKml export, two FormatConverter conversions, archiving, geodatabase creation,
' selection, projection, buffering and moving. Most of them follow one sequence. They open the
' input with DatasetHandle.OpenDataset, pass the LookupTables sum gate and a LicenseState level
' test, and in some cases refuse an output that already exists. They then call
' EnvironmentSetup.InitializeEnvironment and finally run one worker from StateCopyModule,
' FormatConverter or XmlCache. Outcomes go to GeneralConstants.WriteToLogFile under a title
' decoded per function, and SelectAndExport, ProjectLayer, Buffer and MoveShapes also write a
' transaction log entry. Every function that opens a handle passes it to ReleaseDataset in a
' Finally block, so early returns and exceptions release it too.
Option Strict Off
Option Explicit On

Imports System.IO
Imports DataAccess

Namespace AlneRix
    Partial Public Class CYVOVOOutRun

        ''' <summary>
        ''' Sends the opened input to XmlCache.WriteKml, with every styling and elevation option
        ''' packed into one XmlCache.LayerInfo. Returns 0 only when WriteKml reports True. A missing
        ''' input, a refused licence, a False result or any exception returns 1. Unlike the four
        ''' vector-style operations, it does not test whether sOutFName already exists and writes no
        ''' transaction log entry.
        ''' </summary>
        Public Function ExportToGoogle(ByVal sInDatasetName As String, ByVal sOutFName As String, _
            Optional ByVal sKMLDescription As String = "Export with CYVOVO", Optional ByVal sLabelField As String = "", _
            Optional ByVal dTransparency As Integer = 0, Optional ByVal sZSource As String = "None", _
            Optional ByVal sZField As String = "", Optional ByVal dZFixed As Double = 0.0, _
            Optional ByVal sZUnits As String = "Meters", Optional ByVal sZType As String = "Absolute", _
            Optional ByVal bExtrude As Boolean = False, Optional ByVal sFillColor As String = "Blue", _
            Optional ByVal sLineColor As String = "Grey", Optional ByVal dLineWidth As Double = 1.0, _
            Optional ByVal bLabels As Boolean = True, Optional ByVal sInfoSymbol As String = "Info", _
            Optional ByVal dInfoSize As Double = 1.0, Optional ByVal iPrec As Integer = 6) As Integer

            ' The decoded title is attached to every log line this call writes, including the
            ' exception line in the Catch.
            Dim sTitle As String = StringDecoder.Decode(61900)
            Dim dsIn As DatasetHandle = Nothing

            Try
                Dim bProceed As Boolean
                Dim sReason As String = String.Empty

                ' Load and check input dataset
                '
                dsIn = DatasetHandle.OpenDataset(sInDatasetName, "")
                ' A Nothing handle means the open failed. The native last-error text is appended
                ' so the log shows the cause, and the Finally still passes the Nothing handle to
                ' ReleaseDataset.
                If dsIn Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sTitle, False)
                    Return 1
                End If

                ' Options reach WriteKml only through these LayerInfo fields, and the pairing
                ' follows the assignments below rather than the field names. For example, the
                ' label field goes into _geometryType, the transparency into _dimension, the
                ' elevation units into _sourceName and the extrude flag into _isEditable. Changing
                ' an assignment here changes what WriteKml receives.
                Dim lInfo As New XmlCache.LayerInfo
                Dim sShapeType As String = DatasetKind.GetDatasetType(dsIn)
                lInfo._layerName = sKMLDescription
                lInfo._layerPath = Path.GetFileNameWithoutExtension(sInDatasetName)
                ' _layerFormat holds the same type string that the style branches below compare
                ' against.
                lInfo._layerFormat = sShapeType
                lInfo._layerType = dsIn
                lInfo._geometryType = sLabelField
                lInfo._dimension = dTransparency
                lInfo._extent = sZSource
                ' _encoding is set only for these two sZSource values: to the fixed height as
                ' text, or to the field name. For any other value it keeps what the new LayerInfo
                ' starts with. dZFixed.ToString() formats with the current culture, so 12.5 can
                ' become "12,5" where the comma is the decimal mark.
                If sZSource = StringDecoder.Decode(9739) Then
                    lInfo._encoding = dZFixed.ToString()
                ElseIf sZSource = StringDecoder.Decode(38768) Then
                    lInfo._encoding = sZField
                End If
                lInfo._sourceName = sZUnits
                lInfo._targetName = sZType
                lInfo._isEditable = bExtrude
                lInfo._isIndexed = bLabels
                lInfo._comment = sInfoSymbol
                lInfo._tolerance = dInfoSize

                ' At most two entries are added: the fixed first pair and, for a recognised shape
                ' type, one combined style string. Dictionary.Add throws on a repeated key, and
                ' the Catch would turn that into return 1.
                Dim dicStyle As New Dictionary(Of String, String)
                dicStyle.Add(StringDecoder.Decode(38316), StringDecoder.Decode(38359))
                ' Both colours go from a name to an integer through ColorFromName, then to a
                ' colour string through ToKmlColor with the same dTransparency. Fill and line
                ' therefore always share one transparency value.
                Dim iFillColor As Integer = NativeMethods.ColorFromName(sFillColor)
                Dim iLineColor As Integer = NativeMethods.ColorFromName(sLineColor)
                Dim sFillColorKml As String = NativeMethods.ToKmlColor(iFillColor, dTransparency)
                Dim sLineColorKml As String = NativeMethods.ToKmlColor(iLineColor, dTransparency)
                Dim sWidth As String
                ' The style value is three parts joined by one decoded separator: fill colour,
                ' line colour and width. The first branch (either of two type strings) takes the
                ' width from dInfoSize, the other two from dLineWidth. With the defaults, each
                ' branch yields CStr(1.0) = "1". A shape type matching none of the branches gets
                ' no style entry at all.
                If sShapeType = StringDecoder.Decode(324) Or sShapeType = StringDecoder.Decode(335) Then
                    sWidth = CStr(dInfoSize)
                    dicStyle.Add(StringDecoder.Decode(38359), sFillColorKml & StringDecoder.Decode(19477) & sLineColorKml & StringDecoder.Decode(19477) & sWidth)
                ElseIf sShapeType = StringDecoder.Decode(773) Then
                    sWidth = CStr(dLineWidth)
                    dicStyle.Add(StringDecoder.Decode(38359), sFillColorKml & StringDecoder.Decode(19477) & sLineColorKml & StringDecoder.Decode(19477) & sWidth)
                ElseIf sShapeType = StringDecoder.Decode(790) Then
                    sWidth = CStr(dLineWidth)
                    dicStyle.Add(StringDecoder.Decode(38359), sFillColorKml & StringDecoder.Decode(19477) & sLineColorKml & StringDecoder.Decode(19477) & sWidth)
                End If
                lInfo._attributes = dicStyle

                Dim bShown As Boolean
                Dim lCount As Long
                LicenseChecker.RefreshLicense()
                ' Unless this sum of lookup counts equals 10, the run is refused whatever the
                ' licence level, after LicenseChecker.ReportLicenseProblem has been called.
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bShown = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                    sReason = StringDecoder.Decode(55714)
                    bProceed = False
                Else
                    ' With the sum at 10, a full licence proceeds with no limit. Otherwise the run
                    ' needs LicenseState.HasExtension, and even then it is capped by feature
                    ' count.
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        If LicenseState.HasExtension Then
                            ' for now restrict to 100 shapes max
                            lCount = dsIn.ActiveLayer.GetFeatureCount(1)
                            ' The cap is a strict greater-than: a layer reporting 100 features
                            ' proceeds, while 101 is refused with the decoded limit reason.
                            If lCount > 100 Then
                                sReason = StringDecoder.Decode(55755)
                                bProceed = False
                            Else
                                bProceed = True
                            End If
                        Else
                            sReason = StringDecoder.Decode(55866)
                            bProceed = False
                        End If
                    Else
                        bProceed = True
                    End If
                End If

                ' Initialisation runs after the decision and whether or not the run was approved,
                ' so a refused call still performs it before logging its refusal.
                Dim bInit As Boolean
                bInit = EnvironmentSetup.InitializeEnvironment()
                bInit = EnvironmentSetup.InitializeEnvironment()

                If bProceed Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sTitle, True)
                    ' iPrec (default 6) is passed to WriteKml unchanged. The Boolean result alone
                    ' chooses between return 0 and return 1.
                    Dim bResult As Boolean = XmlCache.WriteKml(dsIn, sOutFName, lInfo, iPrec)
                    If bResult Then
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sTitle, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    End If
                    ' Reached when WriteKml returns False. No approving branch sets sReason, so it
                    ' is still String.Empty here and the log line carries only the decoded prefix.
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

                ' Refusal path. sReason holds the text set by whichever check refused the run: the
                ' sum gate, the feature cap or the missing extension.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1

            Catch ex As Exception
                ' Any exception raised inside the Try, from OpenDataset, GetFeatureCount, the
                ' colour helpers or WriteKml, ends here with return 1. The Finally still runs
                ' before the value is handed back.
                GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sTitle, True)
                Return 1
            Finally
                ' Runs on every exit from the Try, early returns included, so the input handle
                ' goes to ReleaseDataset once per call.
                ReleaseDataset(dsIn)
            End Try

        End Function

        ''' <summary>
        ''' Passes the opened input handle and the output name to FormatConverter.ConvertMapInfo.
        ''' The licence rules match ExportToGoogle, except that a non-full licence with the
        ''' extension proceeds without any feature cap. There is no existing-output check and no
        ''' transaction log entry.
        ''' </summary>
        Public Function ImportFromMapInfo(ByVal sInDatasetName As String, ByVal sOutFName As String) As Integer

            Dim sTitle As String = StringDecoder.Decode(61929)
            Dim bProceed As Boolean
            Dim dsIn As DatasetHandle = Nothing

            Try
                Dim sReason As String = String.Empty

                ' Load and check input dataset
                '
                dsIn = DatasetHandle.OpenDataset(sInDatasetName)
                ' OpenDataset is called here with the name alone, unlike the two-argument calls
                ' elsewhere in this class.
                If dsIn Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sTitle, False)
                    Return 1
                End If

                Dim bShown As Boolean
                LicenseChecker.RefreshLicense()
                ' Same LookupTables gate as ExportToGoogle: any total other than 10 refuses the
                ' run regardless of licence level.
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bShown = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                    sReason = StringDecoder.Decode(55714)
                    bProceed = False
                Else
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        If LicenseState.HasExtension Then
                            bProceed = True
                        Else
                            sReason = StringDecoder.Decode(55866)
                            bProceed = False
                        End If
                    Else
                        bProceed = True
                    End If
                End If

                Dim bInit As Boolean
                bInit = EnvironmentSetup.InitializeEnvironment()
                bInit = EnvironmentSetup.InitializeEnvironment()

                If bProceed Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sTitle, True)
                    ' Only the Boolean from ConvertMapInfo decides success. sReason is empty on
                    ' this path, so a False result logs just the decoded prefix.
                    Dim bResult As Boolean = FormatConverter.ConvertMapInfo(dsIn, sOutFName)
                    If bResult Then
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sTitle, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    End If
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1

            Catch ex As Exception
                GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sTitle, True)
                Return 1
            Finally
                ReleaseDataset(dsIn)
            End Try

        End Function

        ''' <summary>
        ''' Passes the input path and output path straight to FormatConverter.ConvertDxf. No dataset
        ''' handle is opened, so this method does no check of its own on the input before the
        ''' licence gate, and it has no Finally block because there is nothing to release.
        ''' </summary>
        Public Function ImportFromDXF(ByVal sInCADFileName As String, ByVal sOutFName As String) As Integer

            Dim sTitle As String = StringDecoder.Decode(62005)
            Dim bProceed As Boolean

            Try
                Dim sReason As String = String.Empty

                Dim bShown As Boolean
                LicenseChecker.RefreshLicense()
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bShown = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                    sReason = StringDecoder.Decode(55714)
                    bProceed = False
                Else
                    ' A full licence, or a non-full licence with the extension, proceeds.
                    ' Otherwise the decoded licence reason is logged and 1 is returned.
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        If LicenseState.HasExtension Then
                            bProceed = True
                        Else
                            sReason = StringDecoder.Decode(55866)
                            bProceed = False
                        End If
                    Else
                        bProceed = True
                    End If
                End If

                Dim bInit As Boolean
                bInit = EnvironmentSetup.InitializeEnvironment()
                bInit = EnvironmentSetup.InitializeEnvironment()

                If bProceed Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sTitle, True)
                    ' The Boolean result alone picks between return 0 and return 1. Exceptions
                    ' from the conversion reach the Catch and also return 1.
                    Dim bResult As Boolean = FormatConverter.ConvertDxf(sInCADFileName, sOutFName)
                    If bResult Then
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sTitle, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    End If
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1

            Catch ex As Exception
                GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sTitle, True)
                Return 1
            End Try

        End Function

        ''' <summary>
        ''' Opens the input only to test its Description, then hands the path to
        ''' StateCopyModule.ZipShapefile. Unlike the other entry points, it performs no licence
        ''' test, no environment initialisation and no existing-output check.
        ''' </summary>
        Public Function ShapeFileToZip(ByVal sInDatasetName As String, ByVal sOutFName As String) As Integer

            Dim sTitle As String = StringDecoder.Decode(62063)
            Dim bProceed As Boolean
            Dim dsIn As DatasetHandle = Nothing

            Try
                ' Load and check input dataset
                '
                dsIn = DatasetHandle.OpenDataset(sInDatasetName, "")
                If dsIn Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sTitle, False)
                    Return 1
                End If

                ' Only an input whose Description equals the decoded type string is accepted.
                ' Anything else logs the decoded rejection text plus the native error and returns
                ' 1, and the Finally still releases the handle.
                If dsIn.Description <> StringDecoder.Decode(1329) Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(62125) & NativeMethods.GetLastErrorMessage(), sTitle, False)
                    Return 1
                End If

                ' bProceed is set to True unconditionally, so the archive branch is always taken
                ' once the Description test has passed.
                bProceed = True
                If bProceed Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sTitle, True)
                    ' ZipShapefile receives the path, not the handle, and the handle stays open
                    ' until the Finally. No result of the call is read, so success is logged
                    ' whenever it returns without throwing.
                    StateCopyModule.ZipShapefile(sInDatasetName, sOutFName, "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sTitle, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 0
                End If

                Return 0

            Catch ex As Exception
                GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sTitle, True)
                Return 1
            Finally
                ReleaseDataset(dsIn)
            End Try

        End Function

        ''' <summary>
        ''' Passes sOutWorkspaceName and sFileGDBName to StateCopyModule.CreateFileGdb. Nothing is
        ''' opened, so there is no Finally. The only gate is the LookupTables sum: when the total is
        ''' 10, any licence level proceeds, with no LicenseState test.
        ''' </summary>
        Public Function CreateFileGDB(ByVal sOutWorkspaceName As String, ByVal sFileGDBName As String) As Integer

            Dim sTitle As String = StringDecoder.Decode(62178)

            Try
                Dim bProceed As Boolean
                Dim sReason As String = ""

                Dim bShown As Boolean
                LicenseChecker.RefreshLicense()
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bShown = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                    sReason = StringDecoder.Decode(55714)
                    bProceed = False
                Else
                    bProceed = True
                End If

                Dim bInit As Boolean
                bInit = EnvironmentSetup.InitializeEnvironment()
                bInit = EnvironmentSetup.InitializeEnvironment()

                If bProceed Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sTitle, True)
                    ' Return 0 follows only a True result. False logs the decoded failure prefix
                    ' with an empty sReason.
                    Dim bResult As Boolean = StateCopyModule.CreateFileGdb(sOutWorkspaceName, sFileGDBName)
                    If bResult Then
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sTitle, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    End If
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1

            Catch ex As Exception
                GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sTitle, True)
                Return 1
            End Try

        End Function

        ''' <summary>
        ''' Passes the input handle, output name and sSQLExpression to
        ''' StateCopyModule.SelectFeatures, together with the decoded function and module names and
        ''' a False flag. Compared with the import functions, it adds an existing-output check and a
        ''' transaction log entry for both outcomes of the worker.
        ''' </summary>
        Public Function SelectAndExport(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sSQLExpression As String) As Integer

            Dim sTitle As String = StringDecoder.Decode(62234)
            Dim sFunction As String = StringDecoder.Decode(62265)
            ' sModule uses the same decoded code as in ProjectLayer; both names are only handed on
            ' to the worker.
            Dim sModule As String = StringDecoder.Decode(2640)
            Dim dsIn As DatasetHandle = Nothing

            Try
                Dim bProceed As Boolean
                Dim sReason As String = String.Empty

                ' Load and check input dataset
                '
                dsIn = DatasetHandle.OpenDataset(sInDatasetName, "")
                If dsIn Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sTitle, False)
                    Return 1
                End If

                Dim bShown As Boolean
                LicenseChecker.RefreshLicense()
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bShown = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                    sReason = StringDecoder.Decode(55714)
                    bProceed = False
                Else
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        ' sReason is assigned before HasExtension is tested, so on any non-full
                        ' licence it keeps this text even when the run is approved. If
                        ' SelectFeatures then returns Nothing, the failure log line appends that
                        ' text.
                        sReason = StringDecoder.Decode(55866)
                        If LicenseState.HasExtension Then
                            bProceed = True
                        Else
                            bProceed = False
                        End If
                    Else
                        bProceed = True
                    End If
                End If

                ' This test runs only after licence approval, so a refused run never reaches
                ' OutputExists. When the output exists, sReason is replaced and SelectFeatures is
                ' never called.
                If bProceed Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sReason = StringDecoder.Decode(55887)
                        bProceed = False
                    Else
                        bProceed = True
                    End If
                End If

                Dim bInit As Boolean
                bInit = EnvironmentSetup.InitializeEnvironment()
                bInit = EnvironmentSetup.InitializeEnvironment()

                If bProceed Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sTitle, True)
                    ' A Nothing result is the only failure signal this method reads from
                    ' SelectFeatures.
                    Dim dsOut As DatasetHandle = StateCopyModule.SelectFeatures(dsIn, sOutFName, sSQLExpression, sFunction, sModule, False)
                    If dsOut IsNot Nothing Then
                        ' On success the output's layer is disposed before its dataset, and both
                        ' are disposed before the transaction entry is written. dsOut is not
                        ' passed to ReleaseDataset.
                        dsOut.ActiveLayer.Dispose()
                        dsOut.Dataset.Dispose()
                        ' The success flag is written as CStr(True), the text "True"; the failure
                        ' entry below writes "False".
                        GeneralConstants.WriteTransactionLogEntry(sTitle, sInDatasetName, sOutFName, CStr(True), "", "")
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sTitle, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    End If
                    GeneralConstants.WriteTransactionLogEntry(sTitle, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1

            Catch ex As Exception
                GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sTitle, True)
                Return 1
            Finally
                ReleaseDataset(dsIn)
            End Try

        End Function

        ''' <summary>
        ''' Opens both the input and a reference dataset, then passes both handles with the output
        ''' name to StateCopyModule.ProjectDataset. The licence, existing-output and logging rules
        ''' match SelectAndExport, including a transaction entry for each outcome of the worker.
        ''' </summary>
        Public Function ProjectLayer(ByVal sInDatasetName As String, ByVal sReferenceDatasetName As String, ByVal sOutFName As String) As Integer

            Dim sTitle As String = StringDecoder.Decode(62300)
            ' The title and the worker's function name decode the same code, so the log lines and
            ' ProjectDataset receive the same label.
            Dim sFunction As String = StringDecoder.Decode(62300)
            Dim sModule As String = StringDecoder.Decode(2640)
            Dim dsIn As DatasetHandle = Nothing
            Dim dsRef As DatasetHandle = Nothing

            Try
                Dim bProceed As Boolean
                Dim sReason As String = String.Empty

                ' Load and check input dataset
                '
                dsIn = DatasetHandle.OpenDataset(sInDatasetName, "")
                If dsIn Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sTitle, False)
                    Return 1
                End If

                dsRef = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
                If dsRef Is Nothing Then
                    ' A failed reference open logs its own decoded message, distinct from the
                    ' input one, and returns 1. The already opened input is still released in the
                    ' Finally.
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(59550) & NativeMethods.GetLastErrorMessage(), sTitle, False)
                    Return 1
                End If

                Dim bShown As Boolean
                LicenseChecker.RefreshLicense()
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bShown = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                    sReason = StringDecoder.Decode(55714)
                    bProceed = False
                Else
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        ' As in SelectAndExport, this reason stays set on an approved non-full
                        ' licence and reappears in the log if ProjectDataset returns Nothing.
                        sReason = StringDecoder.Decode(55866)
                        If LicenseState.HasExtension Then
                            bProceed = True
                        Else
                            bProceed = False
                        End If
                    Else
                        bProceed = True
                    End If
                End If

                If bProceed Then
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sReason = StringDecoder.Decode(55887)
                        bProceed = False
                    Else
                        bProceed = True
                    End If
                End If

                Dim bInit As Boolean
                bInit = EnvironmentSetup.InitializeEnvironment()
                bInit = EnvironmentSetup.InitializeEnvironment()

                If bProceed Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sTitle, True)
                    ' A Nothing result means failure, as for the other vector-style operations.
                    ' Otherwise the output's layer and dataset are disposed here.
                    Dim dsOut As DatasetHandle = StateCopyModule.ProjectDataset(dsIn, dsRef, sOutFName, sFunction, sModule)
                    If dsOut IsNot Nothing Then
                        dsOut.ActiveLayer.Dispose()
                        dsOut.Dataset.Dispose()
                        GeneralConstants.WriteTransactionLogEntry(sTitle, sInDatasetName, sOutFName, CStr(True), "", "")
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sTitle, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    End If
                    GeneralConstants.WriteTransactionLogEntry(sTitle, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1

            Catch ex As Exception
                GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sTitle, True)
                Return 1
            Finally
                ' The input is released before the reference. Both calls run on every exit, so
                ' after a failed reference open the second call receives Nothing.
                ReleaseDataset(dsIn)
                ReleaseDataset(dsRef)
            End Try

        End Function

#Region " VECTOR OPERATIONS "

        ' Buffer
        Public Function Buffer(ByVal sInDatasetName As String, ByVal sOutFName As String, Optional ByVal dBufferDistance As Double = 0.0, _
            Optional ByVal sBufferField As String = "", _
            Optional ByVal bDissolve As Boolean = False, Optional ByVal sDissolveFields As String = "", _
            Optional ByVal sStatisticsFields As String = "", Optional ByVal bCreateMultipart As Boolean = False) As Integer

            ' Buffer passes the distance, distance field, dissolve flag and fields, statistics
            ' fields and multipart flag to StateCopyModule.BufferFeatures unchanged; this method
            ' does not itself choose between dBufferDistance and sBufferField. Its licence rule is
            ' the stricter one shared with ExportToGoogle, with the 100-feature cap for a non-full
            ' licence with the extension.
            Dim sTitle As String = StringDecoder.Decode(1005)
            Dim dsIn As DatasetHandle = Nothing

            Try
                Dim bProceed As Boolean
                Dim sReason As String = String.Empty

                ' Load and check input dataset
                '
                dsIn = DatasetHandle.OpenDataset(sInDatasetName, "")
                If dsIn Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sTitle, False)
                    Return 1
                End If

                Dim bShown As Boolean
                Dim iFCount As Long
                LicenseChecker.RefreshLicense()
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bShown = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                    sReason = StringDecoder.Decode(55714)
                    bProceed = False
                Else
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        If LicenseState.HasExtension Then
                            ' for now restrict to 100 shapes max
                            iFCount = dsIn.ActiveLayer.GetFeatureCount(1)
                            ' Same strict cap: 100 features pass and 101 are refused. The count is
                            ' held in a Long.
                            If iFCount > 100 Then
                                sReason = StringDecoder.Decode(55755)
                                bProceed = False
                            Else
                                bProceed = True
                            End If
                        Else
                            ' Here sReason is set only in refusing branches. After an approved run
                            ' it stays empty unless OutputExists refuses, so a Nothing result from
                            ' BufferFeatures logs just the prefix.
                            sReason = StringDecoder.Decode(55866)
                            bProceed = False
                        End If
                    Else
                        bProceed = True
                    End If
                End If

                If bProceed Then
                    ' Checked only after licence approval. An existing output replaces sReason and
                    ' blocks BufferFeatures entirely.
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sReason = StringDecoder.Decode(55887)
                        bProceed = False
                    Else
                        bProceed = True
                    End If
                End If

                Dim bInit As Boolean
                bInit = EnvironmentSetup.InitializeEnvironment()
                bInit = EnvironmentSetup.InitializeEnvironment()

                If bProceed Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sTitle, True)
                    ' With the defaults the worker receives distance 0.0, empty field lists and
                    ' both flags False.
                    Dim dsOut As DatasetHandle = StateCopyModule.BufferFeatures(dsIn, sOutFName, dBufferDistance, sBufferField, bDissolve, sDissolveFields, sStatisticsFields, bCreateMultipart)
                    If dsOut IsNot Nothing Then
                        dsOut.ActiveLayer.Dispose()
                        dsOut.Dataset.Dispose()
                        GeneralConstants.WriteTransactionLogEntry(sTitle, sInDatasetName, sOutFName, CStr(True), "", "")
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sTitle, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    End If
                    GeneralConstants.WriteTransactionLogEntry(sTitle, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1

            Catch ex As Exception
                GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sTitle, True)
                Return 1
            Finally
                ReleaseDataset(dsIn)
            End Try

        End Function

        ''' <summary>
        ''' Passes the input handle, output name, a decoded string and the two offsets dDeltaX and
        ''' dDeltaY to StateCopyModule.MoveFeatures. A non-full licence with the extension proceeds
        ''' with no feature cap, and the existing-output check and transaction logging follow
        ''' SelectAndExport.
        ''' </summary>
        Public Function MoveShapes(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dDeltaX As Double, ByVal dDeltaY As Double) As Integer

            Dim sTitle As String = StringDecoder.Decode(62325)
            Dim dsIn As DatasetHandle = Nothing

            Try
                Dim bProceed As Boolean
                Dim sReason As String = String.Empty

                ' Load and check input dataset
                '
                dsIn = DatasetHandle.OpenDataset(sInDatasetName, "")
                If dsIn Is Nothing Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(14454) & NativeMethods.GetLastErrorMessage(), sTitle, False)
                    Return 1
                End If

                Dim bShown As Boolean
                LicenseChecker.RefreshLicense()
                If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                    bShown = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                    sReason = StringDecoder.Decode(55714)
                    bProceed = False
                Else
                    If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                        ' Set before the extension test, so an approved non-full run keeps this
                        ' reason and logs it if MoveFeatures returns Nothing.
                        sReason = StringDecoder.Decode(55866)
                        If LicenseState.HasExtension Then
                            bProceed = True
                        Else
                            bProceed = False
                        End If
                    Else
                        bProceed = True
                    End If
                End If

                If bProceed Then
                    ' An existing output replaces sReason with the decoded exists message and
                    ' skips MoveFeatures.
                    If DatasetHandle.OutputExists(sOutFName) Then
                        sReason = StringDecoder.Decode(55887)
                        bProceed = False
                    Else
                        bProceed = True
                    End If
                End If

                Dim bInit As Boolean
                bInit = EnvironmentSetup.InitializeEnvironment()
                bInit = EnvironmentSetup.InitializeEnvironment()

                If bProceed Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sTitle, True)
                    ' The layer and dataset of dsOut are released here after the call; dsIn is
                    ' released in the Finally.
                    Dim dsOut As DatasetHandle = StateCopyModule.MoveFeatures(dsIn, sOutFName, StringDecoder.Decode(5281), dDeltaX, dDeltaY)
                    If dsOut IsNot Nothing Then
                        dsOut.ActiveLayer.Dispose()
                        dsOut.Dataset.Dispose()
                        GeneralConstants.WriteTransactionLogEntry(sTitle, sInDatasetName, sOutFName, CStr(True), "", "")
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sTitle, True)
                        GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                        Return 0
                    End If
                    ' The failure entry is written before the log lines, so the transaction log
                    ' records "False" even though no output handle was produced.
                    GeneralConstants.WriteTransactionLogEntry(sTitle, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    Return 1
                End If

                GeneralConstants.WriteToLogFile(StringDecoder.Decode(36796) & sReason, sTitle, True)
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                Return 1

            Catch ex As Exception
                GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sTitle, True)
                Return 1
            Finally
                ReleaseDataset(dsIn)
            End Try

        End Function

#End Region

    End Class
End Namespace
