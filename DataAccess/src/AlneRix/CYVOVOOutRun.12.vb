' Runs seven dataset tools: field ordering, field redefinition, field deletion, reverse geocoding,
' perpendiculars to polylines, point intersection and point thinning. Each one returns an integer
' status, 0 for success and 1 for any failure. Each opens its input dataset (and a reference
' dataset for the three two-dataset tools), passes a shared license gate, refuses an output name
' that OutputExists reports, and initializes the environment. It then hands the opened handles to
' FieldEditor or KeyValueSelectors, which build the output. Every path, including a caught
' exception, jumps to the ExitFunction label so the opened handles are released.
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

#Region "Integrate Datasets"
    ''' <summary>
    ''' Hands the opened input, the output name and the parsed field list to
    ''' FieldEditor.OrderFieldFeatureClass. Returns 0 only when that call gives back a handle. An
    ''' unopened input, a failed license gate, a reported output name, an empty parsed list, a
    ''' Nothing result or any exception returns 1.
    ''' </summary>
    Public Function OrderFields(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sFieldList As String) As Integer

        ' Tags every log line this method writes and fills the first column of its transaction log
        ' entry.
        Dim sFunctionName As String = "OrderFields()"
        Dim sConstFieldName As String = StringDecoder.Decode(5646)
        Dim sInFromDateFieldName As String = StringDecoder.Decode(2640)

        ' Declared outside Try and set to Nothing so the ExitFunction block can release it on
        ' every path, even when OpenDataset itself throws.
        Dim srcFeatLay As DatasetHandle = Nothing

        Try
            Dim bIsGood As Boolean
            Dim sMessaging As String = String.Empty
            Dim sAuxOutFName As String
            Dim bEnvironOk As Boolean
            Dim bLicenseRequested As Boolean

            ' A Nothing result is the only open failure handled explicitly. It returns 1 before
            ' any license work and without a transaction log entry.
            srcFeatLay = DatasetHandle.OpenDataset(sInDatasetName, "")
            If srcFeatLay Is Nothing Then
                GeneralConstants.WriteToLogFile("Could not open input feature dataset. " + NativeMethods.GetNewLine(), sFunctionName, False)
                OrderFields = 1
                GoTo ExitFunction
            End If
            sAuxOutFName = FolderValidator.DropExtensionFromPath(sOutFName)

            '...Check extension
            LicenseChecker.RefreshLicense()
            ' The gate passes only when twice CountBuffer(5) plus CountBuffer(2) plus
            ' CountBuffer(9) is exactly 10. For example, counts 3, 2 and 2 give 6+2+2=10 and pass,
            ' while 3, 2 and 3 give 11 and fail.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                ' On a failed gate bIsGood is forced False whatever ReportLicenseProblem returns,
                ' so the run ends at the generic failure block with the extension message.
                bLicenseRequested = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessaging = "This functionality requires Network or Network OnDemand Extension to be activated."
                bIsGood = False
            Else
                ' Once past the gate, a full license level is enough. Otherwise the run continues
                ' only if HasExtension is true. sMessaging is filled either way, so a later worker
                ' failure still carries this license note even when the extension allowed the run.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sMessaging = "No Network OnDemand license found. This functionality requires Network OnDemand Extension."
                    If LicenseState.HasExtension Then
                        bIsGood = True
                    Else
                        bIsGood = False
                    End If
                Else
                    bIsGood = True
                End If
            End If

            '...Validate Input Name
            If bIsGood = True Then
                ' The run continues only when OutputExists reports false for the output name. This
                ' check is skipped when the license already failed, which leaves the license
                ' message in sMessaging.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessaging = "Output layer must be provided"
                    bIsGood = False
                Else
                    bIsGood = True
                End If
            End If

            ' Environment initialization runs whether or not validation passed, and its Boolean
            ' result does not decide the outcome; only bIsGood does.
            bEnvironOk = EnvironmentSetup.InitializeEnvironment()
            bEnvironOk = EnvironmentSetup.InitializeEnvironment()

            If bIsGood = True Then
                ' The start entry is written only for runs that passed every check, so a log with
                ' no start line points to a validation or open failure.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFunctionName, True)

                Dim aOutFieldList As List(Of String)
                ' The field list is resolved against the opened input dataset. An empty result
                ' returns 1 before FieldEditor is called, and no transaction entry is written for
                ' that case.
                aOutFieldList = UpdateRuleParser.ParseFieldList(srcFeatLay, sFieldList, "0")

                If aOutFieldList.Count = 0 Then
                    GeneralConstants.WriteToLogFile("No fields found as input for the requested Order Fields." + NativeMethods.GetNewLine(), sFunctionName, False)
                    OrderFields = 1
                    GoTo ExitFunction
                End If

                Dim pNewFeatLay As DatasetHandle

                ' FieldEditor receives the source handle rather than its name, so the input must
                ' still be open here. A Nothing result is the only failure signal checked.
                pNewFeatLay = FieldEditor.OrderFieldFeatureClass(srcFeatLay, sOutFName, aOutFieldList)
                If pNewFeatLay IsNot Nothing Then
                    ' The caller gets back only a status code, so the new handle's layer and
                    ' dataset are disposed here. The source handle is left for ReleaseDataset at
                    ' ExitFunction.
                    pNewFeatLay.ActiveLayer.Dispose()
                    pNewFeatLay.Dataset.Dispose()
                    ' CStr(True) writes "True" into the status column. The input and output names
                    ' identify the run, and the last two columns stay empty.
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    OrderFields = 0
                    GoTo ExitFunction
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    ' The failure text is the fixed sentence followed directly by sMessaging.
                    ' sMessaging may be empty or may still hold the license note from the non-full
                    ' license branch.
                    GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    OrderFields = 1
                    GoTo ExitFunction
                End If
            End If

            ' Reached only when validation left bIsGood False, which means a failed gate, a
            ' missing extension or a reported output name. sMessaging holds the reason, and no
            ' transaction entry is written.
            GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            OrderFields = 1
            GoTo ExitFunction

        Catch ex As Exception
            ' Any exception from opening, parsing or the worker is logged by its message alone and
            ' mapped to 1. Control still goes on to ExitFunction.
            GeneralConstants.WriteToLogFile(ex.Message + NativeMethods.GetNewLine(), sFunctionName, True)
            OrderFields = 1
            GoTo ExitFunction
        End Try

ExitFunction:
        ' This label is the single exit. The input handle is released here on success and failure
        ' alike, and the status set before the GoTo stays as the return value.
        ReleaseDataset(srcFeatLay)
    End Function
    ''' <summary>
    ''' Unlike OrderFields, the redefinition list is not parsed here. The raw sRedefineFieldList
    ''' string goes straight to FieldEditor, so there is no empty-list check and an empty string
    ''' reaches the worker unchanged.
    ''' </summary>
    Public Function RedefineFields(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sRedefineFieldList As String) As Integer

        Dim sFunctionName As String = "RedefineFields()"
        Dim sConstFieldName As String = "Id"
        Dim sAuxFieldName As String = StringDecoder.Decode(30222)
        Dim srcFeatLay As DatasetHandle = Nothing

        Try
            Dim bIsGood As Boolean
            Dim sMessaging As String = String.Empty
            Dim bEnvironOk As Boolean
            Dim bLicenseRequested As Boolean

            ' Same open, license and output-name sequence as OrderFields. The steps run in the
            ' same order and return 1 at the same points.
            srcFeatLay = DatasetHandle.OpenDataset(sInDatasetName, "")
            If srcFeatLay Is Nothing Then
                GeneralConstants.WriteToLogFile("Could not open input feature dataset. " + NativeMethods.GetNewLine(), sFunctionName, False)
                RedefineFields = 1
                GoTo ExitFunction
            End If

            '...Check extension
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseRequested = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessaging = "This functionality requires Network or Network OnDemand Extension to be activated."
                bIsGood = False
            Else
                ' The three field tools need only HasExtension under a non-full license. No
                ' feature-count limit applies to them, unlike the geometry tools further down.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sMessaging = "No Network OnDemand license found. This functionality requires Network OnDemand Extension."
                    If LicenseState.HasExtension Then
                        bIsGood = True
                    Else
                        bIsGood = False
                    End If
                Else
                    bIsGood = True
                End If
            End If

            '...Validate Input Name
            If bIsGood = True Then
                ' The output-name rule is applied only after the license branch has set bIsGood
                ' True.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessaging = "Output layer must be provided"
                    bIsGood = False
                Else
                    bIsGood = True
                End If
            End If

            bEnvironOk = EnvironmentSetup.InitializeEnvironment()
            bEnvironOk = EnvironmentSetup.InitializeEnvironment()

            If bIsGood = True Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFunctionName, True)

                Dim pNewFeatLay As DatasetHandle

                ' The fixed field name "Id" set at the top is passed to the worker together with
                ' the unparsed redefinition text.
                pNewFeatLay = FieldEditor.RedefineFieldFeatureClass(srcFeatLay, sOutFName, sConstFieldName, sRedefineFieldList)
                If pNewFeatLay IsNot Nothing Then
                    ' Disposing the produced handle's parts is the only cleanup of the output.
                    ' ReleaseDataset at ExitFunction touches only srcFeatLay.
                    pNewFeatLay.ActiveLayer.Dispose()
                    pNewFeatLay.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    RedefineFields = 0
                    GoTo ExitFunction
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    RedefineFields = 1
                    GoTo ExitFunction
                End If
            End If

            GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            RedefineFields = 1
            GoTo ExitFunction

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message + NativeMethods.GetNewLine(), sFunctionName, True)
            RedefineFields = 1
            GoTo ExitFunction
        End Try

ExitFunction:
        ReleaseDataset(srcFeatLay)
    End Function
    ''' <summary>
    ''' Parses sFieldList against the input in the same way as OrderFields. It passes that list and
    ''' the fixed name "Id" to FieldEditor.DeleteFieldsFromFeatureClass, and returns 0 only for a
    ''' non-Nothing result.
    ''' </summary>
    Public Function DeleteMultipleFields(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal sFieldList As String) As Integer

        Dim sFunctionName As String = "DeleteMultipleFields()"
        Dim sConstFieldName As String = "Id"
        Dim sAuxFieldName As String = StringDecoder.Decode(30222)
        Dim srcFeatLay As DatasetHandle = Nothing

        Try
            Dim bIsGood As Boolean
            Dim sMessaging As String = String.Empty
            Dim bEnvironOk As Boolean
            Dim bLicenseRequested As Boolean

            srcFeatLay = DatasetHandle.OpenDataset(sInDatasetName, "")
            If srcFeatLay Is Nothing Then
                GeneralConstants.WriteToLogFile("Could not open input feature dataset. " + NativeMethods.GetNewLine(), sFunctionName, False)
                DeleteMultipleFields = 1
                GoTo ExitFunction
            End If

            '...Check extension
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseRequested = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessaging = "This functionality requires Network or Network OnDemand Extension to be activated."
                bIsGood = False
            Else
                ' The license gate and non-full license handling match the other two field tools,
                ' including setting the message before HasExtension is checked.
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    sMessaging = "No Network OnDemand license found. This functionality requires Network OnDemand Extension."
                    If LicenseState.HasExtension Then
                        bIsGood = True
                    Else
                        bIsGood = False
                    End If
                Else
                    bIsGood = True
                End If
            End If

            '...Validate Input Name
            If bIsGood = True Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessaging = "Output layer must be provided"
                    bIsGood = False
                Else
                    bIsGood = True
                End If
            End If

            bEnvironOk = EnvironmentSetup.InitializeEnvironment()
            bEnvironOk = EnvironmentSetup.InitializeEnvironment()

            If bIsGood = True Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFunctionName, True)

                Dim aOutFieldList As List(Of String)
                aOutFieldList = UpdateRuleParser.ParseFieldList(srcFeatLay, sFieldList, "0")

                ' An empty parsed list returns 1 with a Delete-specific message, before the worker
                ' runs and without a transaction entry.
                If aOutFieldList.Count = 0 Then
                    GeneralConstants.WriteToLogFile("No fields found as input for the requested Delete Fields." + NativeMethods.GetNewLine(), sFunctionName, False)
                    DeleteMultipleFields = 1
                    GoTo ExitFunction
                End If

                Dim pNewFeatLay As DatasetHandle
                ' Here the "Id" name travels with the parsed list, whereas OrderFields passes only
                ' the list.
                pNewFeatLay = FieldEditor.DeleteFieldsFromFeatureClass(srcFeatLay, sOutFName, sConstFieldName, aOutFieldList)
                If pNewFeatLay IsNot Nothing Then
                    pNewFeatLay.ActiveLayer.Dispose()
                    pNewFeatLay.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    DeleteMultipleFields = 0
                    GoTo ExitFunction
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    DeleteMultipleFields = 1
                    GoTo ExitFunction
                End If
            End If

            GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            DeleteMultipleFields = 1
            GoTo ExitFunction

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message + NativeMethods.GetNewLine(), sFunctionName, True)
            DeleteMultipleFields = 1
            GoTo ExitFunction
        End Try

ExitFunction:
        ReleaseDataset(srcFeatLay)
    End Function
    ''' <summary>
    ''' Builds sOutFName from the input and a reference dataset within dSearchTol. sType decides how
    ''' many caller field names go into the mapping: none, two or four. The optional field names
    ''' default to empty, and bKeepSourceSref defaults to True.
    ''' </summary>
    Public Function ReverseGeocoding(ByVal sInDatasetName As String, ByVal sReferenceDatasetName As String, ByVal sOutFName As String, ByVal dSearchTol As Double, ByVal sType As String, Optional ByVal sFromLeftField As String = "", Optional ByVal sToLeftField As String = "", Optional ByVal sFromRightField As String = "", Optional ByVal sToRightField As String = "", Optional ByVal sAdditionalFields As String = "", Optional ByVal bKeepSourceSref As Boolean = True) As Integer

        Dim sFunctionName As String = "ReverseGeocoding()"
        Dim sConstFieldName As String = StringDecoder.Decode(16689)
        Dim sInFromDateFieldName As String = StringDecoder.Decode(2640)
        Dim srcFeatLay As DatasetHandle = Nothing
        ' Also starts as Nothing, so ExitFunction can release both handles even when the source
        ' fails to open and the reference is never opened.
        Dim refFeatLay As DatasetHandle = Nothing

        Try
            Dim bIsGood As Boolean
            Dim sMessaging As String = String.Empty
            Dim sGeomType As String
            Dim bEnvironOk As Boolean
            Dim bLicenseRequested As Boolean
            Dim lSrcCount As Long
            Dim lRefCount As Long

            srcFeatLay = DatasetHandle.OpenDataset(sInDatasetName, "")
            If srcFeatLay Is Nothing Then
                GeneralConstants.WriteToLogFile("Could not open input feature dataset. " + NativeMethods.GetNewLine(), sFunctionName, False)
                ReverseGeocoding = 1
                GoTo ExitFunction
            End If

            ' The reference is opened only after the source succeeded. A failure of either one
            ' returns 1 before type or license checks.
            refFeatLay = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            If refFeatLay Is Nothing Then
                GeneralConstants.WriteToLogFile("Could not open reference feature dataset. " + NativeMethods.GetNewLine(), sFunctionName, False)
                ReverseGeocoding = 1
                GoTo ExitFunction
            End If

            sGeomType = DatasetKind.GetGeometryType(srcFeatLay)

            ' Lookups on this map ignore letter case because it uses an ordinal case-insensitive
            ' comparer. Add throws on a repeated key, and that exception would end in the catch
            ' block with status 1.
            Dim sAbbreviations As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

            '...Validate Abbreviation Fields
            If UCase(sType) = StringDecoder.Decode(16796) Then
                '...Do nothing
            ElseIf UCase(sType) = StringDecoder.Decode(34267) Then
                ' Or evaluates both tests. Either from-left or to-left being empty returns 1 here,
                ' before the license gate is reached.
                If sFromLeftField = "" Or sToLeftField = "" Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(64153) + NativeMethods.GetNewLine(), sFunctionName, False)
                    ReverseGeocoding = 1
                    GoTo ExitFunction
                Else
                    sAbbreviations.Add(StringDecoder.Decode(34288), sFromLeftField)
                    sAbbreviations.Add(StringDecoder.Decode(6210), sToLeftField)
                End If
            ElseIf UCase(sType) = StringDecoder.Decode(64323) Then
                ' All four field names must be non-empty. For example, a call that leaves only
                ' sToRightField empty still returns 1 at this point.
                If sFromLeftField = "" Or sToLeftField = "" Or sFromRightField = "" Or sToRightField = "" Then
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(64338) + NativeMethods.GetNewLine(), sFunctionName, False)
                    ReverseGeocoding = 1
                    GoTo ExitFunction
                Else
                    sAbbreviations.Add(StringDecoder.Decode(34291), sFromLeftField)
                    sAbbreviations.Add(StringDecoder.Decode(34296), sToLeftField)
                    sAbbreviations.Add(StringDecoder.Decode(34301), sFromRightField)
                    sAbbreviations.Add(StringDecoder.Decode(34306), sToRightField)
                End If
            Else
                ' Any other sType, including an empty string, is replaced with a fixed type and
                ' gets no field entries. The worker therefore never sees an unrecognized caller
                ' value.
                sType = StringDecoder.Decode(64490)
                '...Everything else
                '...Do nothing
            End If

            Dim aAdditionalFieldList As List(Of String)
            ' Additional fields are resolved against the reference dataset, not the input. An
            ' empty result is allowed here, unlike the empty-list stop in the field tools.
            aAdditionalFieldList = UpdateRuleParser.ParseFieldList(refFeatLay, sAdditionalFields, "0")

            '...Check extension
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseRequested = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessaging = "This functionality requires Network or Network OnDemand Extension to be activated."
                bIsGood = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Under a non-full license with the extension, each dataset may hold at
                        ' most 100 features. For example, 100 and 40 pass, while 101 and 5 fail
                        ' because Or checks both counts.
                        lSrcCount = srcFeatLay.ActiveLayer.GetFeatureCount(1)
                        lRefCount = refFeatLay.ActiveLayer.GetFeatureCount(1)
                        If lSrcCount > 100 Or lRefCount > 100 Then
                            sMessaging = StringDecoder.Decode(55755)
                            bIsGood = False
                        Else
                            bIsGood = True
                        End If
                    Else
                        ' In the geometry tools the no-extension message is set only in this
                        ' branch, so a run allowed by the extension carries no license note into a
                        ' later failure message.
                        sMessaging = "No Network OnDemand license found. This functionality requires Network OnDemand Extension."
                        bIsGood = False
                    End If
                Else
                    bIsGood = True
                End If
            End If

            '...Validate Input Name
            If bIsGood = True Then
                ' The output-name rule matches the field tools and is applied only after a passing
                ' license branch.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessaging = "Output layer must be provided"
                    bIsGood = False
                Else
                    bIsGood = True
                End If
            End If

            bEnvironOk = EnvironmentSetup.InitializeEnvironment()
            bEnvironOk = EnvironmentSetup.InitializeEnvironment()

            If bIsGood = True Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFunctionName, True)

                Dim pNewFeatLay As DatasetHandle

                ' CSng narrows dSearchTol to Single, so tolerances that need more than about seven
                ' significant digits are rounded; for example, 0.1 arrives as about 0.100000001. A
                ' recognized sType is passed in the caller's own casing, because only its UCase
                ' form was compared.
                pNewFeatLay = KeyValueSelectors.ReversedGeocoding(srcFeatLay, refFeatLay, sOutFName, CSng(dSearchTol), sType, sAbbreviations, aAdditionalFieldList, bKeepSourceSref)
                If pNewFeatLay IsNot Nothing Then
                    pNewFeatLay.ActiveLayer.Dispose()
                    pNewFeatLay.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    ReverseGeocoding = 0
                    GoTo ExitFunction
                Else
                    ' The transaction entry records "False" for a Nothing result. The log then
                    ' gets the fixed failure sentence plus whatever sMessaging holds.
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    ReverseGeocoding = 1
                    GoTo ExitFunction
                End If
            End If

            GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            ReverseGeocoding = 1
            GoTo ExitFunction

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message + NativeMethods.GetNewLine(), sFunctionName, True)
            ReverseGeocoding = 1
            GoTo ExitFunction
        End Try

ExitFunction:
        ' The reference is released before the source, the reverse of the opening order. Both
        ' calls run on every exit path.
        ReleaseDataset(refFeatLay)
        ReleaseDataset(srcFeatLay)

    End Function
    ''' <summary>
    ''' Follows the same two-dataset flow as ReverseGeocoding, without type or field-name options.
    ''' The link field name and date field name fixed at the top go to
    ''' KeyValueSelectors.PerpendicularsToPolylines along with the narrowed tolerance.
    ''' </summary>
    Public Function PerpendicularsToPolylines(ByVal sInDatasetName As String, ByVal sReferenceDatasetName As String, ByVal sOutFName As String, ByVal dSearchTol As Double, Optional ByVal bKeepSourceSref As Boolean = True) As Integer

        Dim sFunctionName As String = "PerpendicularsToPolylines()"
        ' Both field names are fixed for every call; the caller cannot change them.
        Dim sOutIDLinkFieldName As String = StringDecoder.Decode(64554)
        Dim sInFromDateFieldName As String = StringDecoder.Decode(2640)
        Dim srcFeatLay As DatasetHandle = Nothing
        Dim refFeatLay As DatasetHandle = Nothing

        Try
            Dim bIsGood As Boolean
            Dim sMessaging As String = String.Empty
            Dim sGeomType As String
            Dim bEnvironOk As Boolean
            Dim bLicenseRequested As Boolean
            Dim lSrcCount As Long
            Dim lRefCount As Long

            srcFeatLay = DatasetHandle.OpenDataset(sInDatasetName, "")
            If srcFeatLay Is Nothing Then
                GeneralConstants.WriteToLogFile("Could not open input feature dataset. " + NativeMethods.GetNewLine(), sFunctionName, False)
                PerpendicularsToPolylines = 1
                GoTo ExitFunction
            End If

            ' Reference open failure has its own message, so the log shows which of the two
            ' datasets could not be opened.
            refFeatLay = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            If refFeatLay Is Nothing Then
                GeneralConstants.WriteToLogFile("Could not open reference feature dataset. " + NativeMethods.GetNewLine(), sFunctionName, False)
                PerpendicularsToPolylines = 1
                GoTo ExitFunction
            End If

            sGeomType = DatasetKind.GetGeometryType(srcFeatLay)

            '...Check extension
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseRequested = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessaging = "This functionality requires Network or Network OnDemand Extension to be activated."
                bIsGood = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        lSrcCount = srcFeatLay.ActiveLayer.GetFeatureCount(1)
                        lRefCount = refFeatLay.ActiveLayer.GetFeatureCount(1)
                        ' The same 100-feature limit applies to both the input and the reference
                        ' under a non-full license. A count of 101 in either one fails the run.
                        If lSrcCount > 100 Or lRefCount > 100 Then
                            sMessaging = StringDecoder.Decode(55755)
                            bIsGood = False
                        Else
                            bIsGood = True
                        End If
                    Else
                        sMessaging = "No Network OnDemand license found. This functionality requires Network OnDemand Extension."
                        bIsGood = False
                    End If
                Else
                    bIsGood = True
                End If
            End If

            '...Validate Input Name
            If bIsGood = True Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessaging = "Output layer must be provided"
                    bIsGood = False
                Else
                    bIsGood = True
                End If
            End If

            bEnvironOk = EnvironmentSetup.InitializeEnvironment()
            bEnvironOk = EnvironmentSetup.InitializeEnvironment()

            If bIsGood = True Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFunctionName, True)

                Dim pNewFeatLay As DatasetHandle

                ' The tolerance is narrowed by CSng as in ReverseGeocoding. bKeepSourceSref is
                ' passed through unchanged, with a default of True.
                pNewFeatLay = KeyValueSelectors.PerpendicularsToPolylines(srcFeatLay, refFeatLay, sOutFName, CSng(dSearchTol), bKeepSourceSref, sOutIDLinkFieldName, sInFromDateFieldName)
                If pNewFeatLay IsNot Nothing Then
                    pNewFeatLay.ActiveLayer.Dispose()
                    pNewFeatLay.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    PerpendicularsToPolylines = 0
                    GoTo ExitFunction
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    PerpendicularsToPolylines = 1
                    GoTo ExitFunction
                End If
            End If

            GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            PerpendicularsToPolylines = 1
            GoTo ExitFunction

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message + NativeMethods.GetNewLine(), sFunctionName, True)
            PerpendicularsToPolylines = 1
            GoTo ExitFunction
        End Try

ExitFunction:
        ReleaseDataset(refFeatLay)
        ReleaseDataset(srcFeatLay)

    End Function
    ''' <summary>
    ''' Takes no tolerance. bTransferSourceAttributes defaults to False and goes unchanged to
    ''' KeyValueSelectors.PointIntersection, along with the link and date field names set at the
    ''' top.
    ''' </summary>
    Public Function PointIntersection(ByVal sInDatasetName As String, ByVal sReferenceDatasetName As String, ByVal sOutFName As String, Optional bTransferSourceAttributes As Boolean = False) As Integer

        Dim sFunctionName As String = "PointIntersection()"
        ' The link field name handed to the worker is the same literal text as sFunctionName.
        Dim sOutIDLinkFieldName As String = "PointIntersection()"
        Dim sInFromDateFieldName As String = StringDecoder.Decode(2640)
        Dim srcFeatLay As DatasetHandle = Nothing
        Dim refFeatLay As DatasetHandle = Nothing

        Try
            Dim bIsGood As Boolean
            Dim sMessaging As String = String.Empty
            Dim sGeomType As String
            Dim bEnvironOk As Boolean
            Dim bLicenseRequested As Boolean
            Dim lSrcCount As Long
            Dim lRefCount As Long

            srcFeatLay = DatasetHandle.OpenDataset(sInDatasetName, "")
            If srcFeatLay Is Nothing Then
                GeneralConstants.WriteToLogFile("Could not open input feature dataset. " + NativeMethods.GetNewLine(), sFunctionName, False)
                PointIntersection = 1
                GoTo ExitFunction
            End If

            refFeatLay = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            If refFeatLay Is Nothing Then
                GeneralConstants.WriteToLogFile("Could not open reference feature dataset. " + NativeMethods.GetNewLine(), sFunctionName, False)
                PointIntersection = 1
                GoTo ExitFunction
            End If

            sGeomType = DatasetKind.GetGeometryType(srcFeatLay)

            '...Check extension
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseRequested = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessaging = "This functionality requires Network or Network OnDemand Extension to be activated."
                bIsGood = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        ' Both counts are taken only on the non-full license path with the
                        ' extension. A full license skips counting entirely.
                        lSrcCount = srcFeatLay.ActiveLayer.GetFeatureCount(1)
                        lRefCount = refFeatLay.ActiveLayer.GetFeatureCount(1)
                        If lSrcCount > 100 Or lRefCount > 100 Then
                            sMessaging = StringDecoder.Decode(55755)
                            bIsGood = False
                        Else
                            bIsGood = True
                        End If
                    Else
                        sMessaging = "No Network OnDemand license found. This functionality requires Network OnDemand Extension."
                        bIsGood = False
                    End If
                Else
                    bIsGood = True
                End If
            End If

            '...Validate Input Name
            If bIsGood = True Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessaging = "Output layer must be provided"
                    bIsGood = False
                Else
                    bIsGood = True
                End If
            End If

            bEnvironOk = EnvironmentSetup.InitializeEnvironment()
            bEnvironOk = EnvironmentSetup.InitializeEnvironment()

            If bIsGood = True Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFunctionName, True)

                Dim pNewFeatLay As DatasetHandle
                '...Perform the Intersection.

                pNewFeatLay = KeyValueSelectors.PointIntersection(srcFeatLay, refFeatLay, sOutFName, bTransferSourceAttributes, sOutIDLinkFieldName, sInFromDateFieldName)
                ' On a Nothing result the worker's failure shows up only as the generic sentence,
                ' since sMessaging is usually empty on this path.
                If pNewFeatLay IsNot Nothing Then
                    pNewFeatLay.ActiveLayer.Dispose()
                    pNewFeatLay.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    PointIntersection = 0
                    GoTo ExitFunction
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    PointIntersection = 1
                    GoTo ExitFunction
                End If
            End If

            GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            PointIntersection = 1
            GoTo ExitFunction

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message + NativeMethods.GetNewLine(), sFunctionName, True)
            PointIntersection = 1
            GoTo ExitFunction
        End Try

ExitFunction:
        ReleaseDataset(refFeatLay)
        ReleaseDataset(srcFeatLay)

    End Function
    ''' <summary>
    ''' Thins one input dataset by dTol into sOutFName, with an optional link output named
    ''' sOutLinkName. Only the input count is limited under a non-full license, and dTol is passed
    ''' as Double without narrowing.
    ''' </summary>
    Public Function ThinPoints(ByVal sInDatasetName As String, ByVal sOutFName As String, ByVal dTol As Double, Optional sOutLinkName As String = "") As Integer

        Dim sFunctionName As String = "ThinPoints()"
        Dim sOutIDLinkFieldName As String = StringDecoder.Decode(64665)
        Dim sInFromDateFieldName As String = StringDecoder.Decode(2640)
        ' Unlike the other tools, these two are declared before Try. They stay False and empty
        ' until the license branch sets them.
        Dim bIsGood As Boolean
        Dim sMessaging As String = String.Empty

        Dim srcFeatLay As DatasetHandle = Nothing

        Try
            Dim bEnvironOk As Boolean
            Dim bLicenseRequested As Boolean
            Dim lSrcCount As Long

            srcFeatLay = DatasetHandle.OpenDataset(sInDatasetName, "")
            If srcFeatLay Is Nothing Then
                ' The open failure message here comes from a decoded constant rather than the
                ' literal sentence the other tools use.
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(57976) + NativeMethods.GetNewLine(), sFunctionName, False)
                ThinPoints = 1
                GoTo ExitFunction
            End If

            ' The dataset type check runs before the license gate, so an unsupported input returns
            ' 1 without any license call. The same decoded constant is passed again to
            ' ThinPointFeatureClass.
            If DatasetKind.GetDatasetType(srcFeatLay) <> StringDecoder.Decode(324) Then
                GeneralConstants.WriteToLogFile("Selected Geometry Type is not supported. " + NativeMethods.GetNewLine(), sFunctionName, False)
                ThinPoints = 1
                GoTo ExitFunction
            End If

            '...Check extension
            LicenseChecker.RefreshLicense()
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseRequested = LicenseChecker.ReportLicenseProblem(StringDecoder.Decode(41751))
                sMessaging = "This functionality requires Network or Network OnDemand Extension to be activated."
                bIsGood = False
            Else
                If Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                    If LicenseState.HasExtension Then
                        lSrcCount = srcFeatLay.ActiveLayer.GetFeatureCount(1)
                        ' Single-dataset limit: 100 features pass and 101 fail. With no reference
                        ' dataset, there is no second count.
                        If lSrcCount > 100 Then
                            sMessaging = StringDecoder.Decode(55755)
                            bIsGood = False
                        Else
                            bIsGood = True
                        End If
                    Else
                        sMessaging = "No Network OnDemand license found. This functionality requires Network OnDemand Extension."
                        bIsGood = False
                    End If
                Else
                    bIsGood = True
                End If
            End If

            '...Validate Input Name
            If bIsGood = True Then
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMessaging = "Output layer must be provided"
                    bIsGood = False
                Else
                    bIsGood = True
                End If
            End If

            bEnvironOk = EnvironmentSetup.InitializeEnvironment()
            bEnvironOk = EnvironmentSetup.InitializeEnvironment()

            If bIsGood = True Then
                GeneralConstants.WriteToLogFile(StringDecoder.Decode(42845), sFunctionName, True)

                Dim pNewFeatLay As DatasetHandle

                ' If OutputExists reports true for sOutLinkName, a note is logged and the name is
                ' blanked, so the worker gets an empty link name. The run is not stopped, and
                ' otherwise the caller's name (empty by default) passes through.
                If DatasetHandle.OutputExists(sOutLinkName) Then
                    GeneralConstants.WriteToLogFile("Output Link layer not provided", sFunctionName, True)
                    sOutLinkName = ""
                End If

                ' dTol keeps Double precision here, unlike the CSng tolerance of the two-dataset
                ' tools. The worker also receives the dataset type constant and two fixed field
                ' names.
                pNewFeatLay = KeyValueSelectors.ThinPointFeatureClass(srcFeatLay, sOutFName, dTol, sOutLinkName, StringDecoder.Decode(324), sOutIDLinkFieldName, StringDecoder.Decode(64805))
                If pNewFeatLay IsNot Nothing Then
                    pNewFeatLay.ActiveLayer.Dispose()
                    pNewFeatLay.Dataset.Dispose()
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(True), "", "")
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55914), sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    ThinPoints = 0
                    GoTo ExitFunction
                Else
                    GeneralConstants.WriteTransactionLogEntry(sFunctionName, sInDatasetName, sOutFName, CStr(False), "", "")
                    GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
                    GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
                    ThinPoints = 1
                    GoTo ExitFunction
                End If
            End If

            GeneralConstants.WriteToLogFile("Could not complete the requested task." + sMessaging, sFunctionName, True)
            GeneralConstants.WriteToLogFile(StringDecoder.Decode(55933), "", False)
            ThinPoints = 1
            GoTo ExitFunction
        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message + NativeMethods.GetNewLine(), sFunctionName, True)
            ThinPoints = 1
            GoTo ExitFunction
        End Try
ExitFunction:
        ' Only the one input handle exists here. The produced handle was already disposed on the
        ' success path.
        ReleaseDataset(srcFeatLay)

    End Function

#End Region

End Class
End Namespace
