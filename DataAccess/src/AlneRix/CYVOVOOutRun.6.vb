' Runs eight geoprocessing commands over datasets opened by name, each wrapping one call into
' DuplicateRemovalTool and returning 0 on success or 1 on any failure or exception. Every command
' follows the same order: open its input datasets, refresh and test the licence, then in some
' commands refuse an already existing output, initialise the environment, parse any ";"-separated
' argument, run the tool and log the outcome. Five commands let a non-full licence with the
' extension run on inputs of at most 100 features; the other three refuse any non-full licence.
' Opened inputs are released in each Finally block through the shared ReleaseDataset helper, while
' output handles returned by the tool are disposed inline.
Imports DataAccess

Namespace AlneRix
Partial Public Class CYVOVOOutRun

    ''' <summary>
    ''' Copies the fields named in sTransferFields from the source onto the target, writing a new
    ''' dataset sOutFName. Failure to open either dataset, a refused licence, an existing output, an
    ''' empty field mapping, a tool failure or an exception all give 1.
    ''' </summary>
    Public Function TransferAttributes(ByVal sSourceDatasetName As String, ByVal sTargetDatasetName As String, ByVal sOutFName As String, ByVal sTransferFields As String) As Integer

        Dim sFunName As String = "TransferAttributes"
        Dim sSubsysName As String = "编辑功能"
        Dim sSubsysCode As String = "---" & vbCrLf

        ' Both handles start as Nothing so the Finally block can release whichever ones were
        ' opened; if the source fails to open, the target is never opened and ReleaseDataset skips
        ' it.
        Dim tmpSourceCls As DatasetHandle = Nothing
        Dim tmpTargetCls As DatasetHandle = Nothing

        Try 'Catch errors that occur during the function execution

            'Declarations
            Dim sMsg As String

            'Initializations
            sMsg = String.Empty

            'Try to acquire the source and target datasets
            tmpSourceCls = DatasetHandle.OpenDataset(sSourceDatasetName, "")
            ' A Nothing handle means the open failed, so the native last-error text is appended to
            ' the log; Exit Try still passes through Finally before the function returns 1.
            If tmpSourceCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                TransferAttributes = 1
                Exit Try
            End If

            tmpTargetCls = DatasetHandle.OpenDataset(sTargetDatasetName, "")
            ' By now the source is already open, so leaving here still has the Finally block
            ' release it.
            If tmpTargetCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开第二个数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                TransferAttributes = 1
                Exit Try
            End If

            'Situations where a free version does not output the results
            Dim bOutFlag As Boolean
            Dim sFileGeodatabasePath As String
            Dim bLicenseFlag As Boolean
            Dim bEnvFlag As Boolean

            ' The parent path is read before any licence test, so an exception from this call goes
            ' straight to Catch and returns 1.
            sFileGeodatabasePath = DatasetKind.CGetParentPath(tmpSourceCls)
            'Check the license
            LicenseChecker.RefreshLicense()
            ' This first licence check passes only when the weighted sum comes to exactly 10; any
            ' other total refuses the command. bOutFlag becomes False here whatever ReportLicenseProblem
            ' returns.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseFlag = LicenseChecker.ReportLicenseProblem("Advanced")
                sMsg = vbCrLf & "许可证验证失败，不能进行此操作。" & vbCrLf
                bOutFlag = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    'The feature count is no more than 100
                    Dim lSourceFeatureCount As Long = tmpSourceCls.ActiveLayer.GetFeatureCount(1)
                    Dim lTargetFeatureCount As Long = tmpTargetCls.ActiveLayer.GetFeatureCount(1)
                    If lSourceFeatureCount > 100 Or lTargetFeatureCount > 100 Then
                        sMsg = vbCrLf & "操作的数据集要素数超过了最大限制（100个），不能进行此操作。" & vbCrLf
                        bOutFlag = False
                    Else
                        bOutFlag = True
                    End If
                Else
                    ' Without the extension, sMsg carries a newline and the code 7998, which
                    ' reaches the log only through the refusal branch below.
                    sMsg = vbCrLf & "7998"
                    bOutFlag = False
                End If
            Else
                bOutFlag = True
            End If

            'Determine whether the output result exists
            If bOutFlag Then
                ' Tested only when every licence gate passed, so an existing output name refuses
                ' the run instead of being overwritten.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMsg = vbCrLf & "所要输出的数据集已存在，不能进行此操作。" & vbCrLf
                    bOutFlag = False
                Else
                    bOutFlag = True
                End If
            End If

            'Set the environment
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()
            ' Runs on every path that reaches here, including refused ones, before bOutFlag
            ' decides whether the tool is called.
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()

            'Execute if having license and if the inputs not null
            If bOutFlag Then
                GeneralConstants.WriteToLogFile("计算开始：" & vbCrLf, sFunName, True)

                'Perform a task according to the properties given 
                Dim dicTagetFieldOpp As Dictionary(Of String, String)
                ' Builds the field mapping by splitting sTransferFields on ";" and resolving the
                ' parts against the source dataset; the resulting dictionary drives the transfer.
                dicTagetFieldOpp = UpdateRuleParser.ParseUpdateRules(tmpSourceCls, sTransferFields, ";")
                ' An empty mapping covers both a parse error and no matching fields; it returns 1
                ' without a transaction log entry, unlike a tool failure.
                If dicTagetFieldOpp.Count = 0 Then
                    GeneralConstants.WriteToLogFile("寻找要转出的属性字段时出现错误或者不存在要转出的字段." & NativeMethods.GetLastErrorMessage(), sFunName, False)
                    TransferAttributes = 1
                    Exit Try
                End If

                Dim pCDS As DatasetHandle
                ' The tool returns the new output as a handle, or Nothing when the transfer
                ' failed.
                pCDS = DuplicateRemovalTool.CTransferAttributes(tmpSourceCls, tmpTargetCls, sOutFName, dicTagetFieldOpp, True)

                If pCDS IsNot Nothing Then
                    ' The output handle is not released in Finally, so its layer and then its
                    ' dataset are disposed here, in the same order ReleaseDataset uses for the
                    ' inputs.
                    pCDS.ActiveLayer.Dispose()
                    pCDS.Dataset.Dispose()

                    'Write to the log file
                    GeneralConstants.WriteTransactionLogEntry(sFunName, sSourceDatasetName, sOutFName, CStr(True), "", sTargetDatasetName)

                    'Return success if the task succeeded
                    GeneralConstants.WriteToLogFile(vbCrLf & "计算成功." & vbCrLf, sFunName, True)
                    ' The closing entry has no function name and is written on the success,
                    ' tool-failure and refusal paths alike.
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning success
                    TransferAttributes = 0
                    ' Exit Try still runs Finally, which releases both inputs before 0 is
                    ' returned.
                    Exit Try
                Else
                    'Write to the log file
                    GeneralConstants.WriteTransactionLogEntry(sFunName, sSourceDatasetName, sOutFName, CStr(False), "", sTargetDatasetName)

                    ' On this path bOutFlag was True, so no refusal message was ever set and sMsg
                    ' is still empty; the log carries only the failure marker.
                    GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning error
                    TransferAttributes = 1
                    Exit Try
                End If
            Else
                ' Refusal path: sMsg holds the licence, feature-limit, 7998 or existing-output
                ' message set above, and no transaction entry is written because the tool never
                ' ran.
                GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                GeneralConstants.WriteToLogFile("计算完成!", "", False)

                'Returning error
                TransferAttributes = 1
                Exit Try
            End If

        Catch ex As Exception
            ' Catches anything from opening, counting, parsing or the tool itself; the message
            ' plus native last-error text is logged, and Finally still releases the inputs.
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFunName, True)
            TransferAttributes = 1
            Exit Try
        Finally
            ' Runs on every exit path, success, failure or exception; each call tolerates a handle
            ' that was never opened.
            ReleaseDataset(tmpSourceCls)
            ReleaseDataset(tmpTargetCls)
        End Try

    End Function
    ''' <summary>
    ''' Merges the base dataset with the datasets listed in sMergeDatasetNames, separated by ";",
    ''' into the new dataset sOutFName, returning 0 on success and 1 otherwise.
    ''' </summary>
    Public Function MergeMulti(ByVal sBaseDatasetName As String, ByVal sMergeDatasetNames As String, ByVal sOutFName As String) As Integer
        Dim sFunName As String = "MergeMulti"
        ' These two strings, an empty one and "---" between two newlines, are passed as they stand
        ' to CMergeMulti.
        Dim c_sOutput As String = ""
        Dim c_slstFlag As String = vbNewLine & "---" & vbNewLine
        ' Only the base dataset is opened here; the datasets to merge reach the tool as names.
        Dim tmpBaseCls As DatasetHandle = Nothing

        Try 'Catch errors that occur during the function execution

            'Initializations
            Dim sMsg As String
            sMsg = String.Empty

            tmpBaseCls = DatasetHandle.OpenDataset(sBaseDatasetName, "")
            ' A failed open logs the native error and returns 1 through Finally, which skips the
            ' Nothing handle.
            If tmpBaseCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开基础数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                MergeMulti = 1
                Exit Try
            End If

            'Situations where a free version does not output the results
            Dim bOutFlag As Boolean
            Dim bLicenseFlag As Boolean
            Dim bEnvFlag As Boolean

            'Check the license
            LicenseChecker.RefreshLicense()
            ' The same weighted licence test used by every command; on failure
            ' ReportLicenseProblem is called with "Advanced" before the refusal message is set.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseFlag = LicenseChecker.ReportLicenseProblem("Advanced")
                sMsg = vbCrLf & "许可证验证失败，不能进行此操作。" & vbCrLf
                bOutFlag = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                sMsg = vbCrLf & "7998"
                bOutFlag = False
            Else
                bOutFlag = True
            End If

            'Determine whether the output result exists
            If bOutFlag Then
                ' Tested only after the licence passed, so an existing output refuses the merge
                ' instead of replacing it.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMsg = vbCrLf & "所要输出的数据集已存在，不能进行此操作。" & vbCrLf
                    bOutFlag = False
                Else
                    bOutFlag = True
                End If
            End If

            'Set the environment
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()
            ' Runs whether or not the run was refused, before bOutFlag is tested.
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()

            'Execute if having license
            If bOutFlag Then
                GeneralConstants.WriteToLogFile("计算开始：" & vbCrLf, sFunName, True)

                'Perform a task according to the properties given 
                Dim lstMergeDTName As List(Of String)
                ' Splits the name list on ";"; an empty result stops with 1 before the tool is
                ' called and without a transaction entry.
                lstMergeDTName = UpdateRuleParser.SplitList(sMergeDatasetNames, ";")
                If lstMergeDTName.Count = 0 Then
                    GeneralConstants.WriteToLogFile("合并指定的数据集时出现错误或者不存在要合并的数据集." & NativeMethods.GetLastErrorMessage(), sFunName, False)
                    MergeMulti = 1
                    Exit Try
                End If

                Dim pCDS As DatasetHandle
                ' The tool returns a handle to the merged output, or Nothing on failure.
                pCDS = DuplicateRemovalTool.CMergeMulti(tmpBaseCls, lstMergeDTName, sOutFName, c_sOutput, c_slstFlag)

                If pCDS IsNot Nothing Then
                    ' The output is closed here, layer before dataset, since Finally releases only
                    ' the base handle.
                    pCDS.ActiveLayer.Dispose()
                    pCDS.Dataset.Dispose()

                    'Write to the log file
                    GeneralConstants.WriteTransactionLogEntry(sFunName, sBaseDatasetName, sOutFName, CStr(True), "", "")

                    'Return success if the task succeeded
                    GeneralConstants.WriteToLogFile(vbCrLf & "计算成功." & vbCrLf, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning success
                    MergeMulti = 0
                    ' Leaving here runs Finally, releasing the base dataset before 0 is returned.
                    Exit Try
                Else
                    'Write to the log file
                    GeneralConstants.WriteTransactionLogEntry(sFunName, sBaseDatasetName, sOutFName, CStr(False), "", "")

                    ' sMsg is still empty on this path, since the run was not refused before the
                    ' tool ran.
                    GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning error
                    MergeMulti = 1
                    Exit Try
                End If
            Else
                ' Refusal path, logging the licence or existing-output message; no transaction
                ' entry is written.
                GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                GeneralConstants.WriteToLogFile("计算完成!", "", False)

                'Returning error
                MergeMulti = 1
                Exit Try
            End If

        Catch ex As Exception
            ' Any exception is logged with the native last-error text and returns 1; the base
            ' handle is still released in Finally.
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFunName, True)
            MergeMulti = 1
            Exit Try
        Finally
            ' The only handle this command opens, released on every exit path.
            ReleaseDataset(tmpBaseCls)
        End Try

    End Function

    ''' <summary>
    ''' Splits sInDatasetName using the features of sSplitDatasetName, writing results into
    ''' sOutWorkspaceName; sField and sPrefix, empty by default, go to the tool unchanged. Returns 0
    ''' on success, 1 otherwise.
    ''' </summary>
    Public Function SplitByLocation(ByVal sInDatasetName As String, ByVal sSplitDatasetName As String _
                                    , ByVal sOutWorkspaceName As String, ByVal sField As String, Optional ByVal sPrefix As String = "") As Integer
        Dim sFunName As String = "SplitByLocation"
        Dim sSubsysName As String = "编辑功能"
        Dim sSubsysCode As String = "11"
        ' Both handles start as Nothing so Finally can release whatever was opened before an early
        ' exit.
        Dim tmpInCls As DatasetHandle = Nothing
        Dim tmpSeparatorCls As DatasetHandle = Nothing

        Try 'Catch errors that occur during the function execution

            'Initializations
            Dim sMsg As String
            sMsg = String.Empty

            'Obtaining the vector data set 
            tmpInCls = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' Open failure of the input returns 1 before the split dataset is opened.
            If tmpInCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                SplitByLocation = 1
                Exit Try
            End If
            tmpSeparatorCls = DatasetHandle.OpenDataset(sSplitDatasetName, "")
            ' Reached with the input already open, which Finally then releases.
            If tmpSeparatorCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开分割数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                SplitByLocation = 1
                Exit Try
            End If

            'Situations where a free version does not output the results
            Dim bOutFlag As Boolean
            Dim bLicenseFlag As Boolean
            Dim bEnvFlag As Boolean

            'Check the license
            LicenseChecker.RefreshLicense()
            ' Same weighted licence test as the other commands; failing it refuses before any
            ' feature is counted.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseFlag = LicenseChecker.ReportLicenseProblem("Advanced")
                sMsg = vbCrLf & "许可证验证失败，不能进行此操作。" & vbCrLf
                bOutFlag = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                ' With a non-full licence, the extension allows the run only when both the input
                ' and the split dataset have at most 100 features.
                If LicenseState.HasExtension Then
                    'The feature count is no more than 100
                    Dim lSourceFeatureCount As Long = tmpInCls.ActiveLayer.GetFeatureCount(1)
                    Dim lTargetFeatureCount As Long = tmpSeparatorCls.ActiveLayer.GetFeatureCount(1)
                    ' For example, 40 input features and 150 split features refuses, because
                    ' either count above 100 is enough.
                    If lSourceFeatureCount > 100 Or lTargetFeatureCount > 100 Then
                        sMsg = vbCrLf & "操作的数据集要素数超过了最大限制（100个），不能进行此操作。" & vbCrLf
                        bOutFlag = False
                    Else
                        bOutFlag = True
                    End If
                Else
                    sMsg = vbCrLf & "7998"
                    bOutFlag = False
                End If
            Else
                bOutFlag = True
            End If

            'Set the environment
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()
            ' Unlike the single-output commands, no existing-output check comes before this; the
            ' workspace name reaches the tool unchecked.
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()

            'Execute if having license
            If bOutFlag Then
                GeneralConstants.WriteToLogFile("计算开始：" & vbCrLf, sFunName, True)

                'Perform a task according to the properties given 
                Dim bSucceedFlag As Boolean
                ' Returns a Boolean rather than a handle, so there is no output to dispose
                ' afterwards.
                bSucceedFlag = DuplicateRemovalTool.CSplitByLocation(tmpInCls, tmpSeparatorCls _
                    , sOutWorkspaceName, sField, sPrefix)

                ' The transaction entry records an empty output name, since results go to a
                ' workspace rather than one named dataset.
                If bSucceedFlag Then
                    'Write to the log file
                    GeneralConstants.WriteTransactionLogEntry(sFunName, sInDatasetName, "", CStr(True), "", "")

                    'Return success if the task succeeded
                    GeneralConstants.WriteToLogFile(vbCrLf & "计算成功." & vbCrLf, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning success
                    SplitByLocation = 0
                    Exit Try
                Else
                    'Write to the log file
                    GeneralConstants.WriteTransactionLogEntry(sFunName, sInDatasetName, "", CStr(False), "", "")

                    ' sMsg is empty here, so only the failure marker is logged alongside the False
                    ' transaction entry.
                    GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning error
                    SplitByLocation = 1
                    Exit Try
                End If
            Else
                ' Refusal path, logging the licence or feature-limit message; the tool was never
                ' called and no transaction entry is written.
                GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                GeneralConstants.WriteToLogFile("计算完成!", "", False)

                'Returning error
                SplitByLocation = 1
                Exit Try
            End If

        Catch ex As Exception
            ' An exception returns 1; Finally still releases both inputs.
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFunName, True)
            SplitByLocation = 1
            Exit Try
        Finally
            ' Releases the input first, then the split dataset, on every exit path.
            ReleaseDataset(tmpInCls)
            ReleaseDataset(tmpSeparatorCls)
        End Try

    End Function

    ''' <summary>
    ''' Splits one dataset into sOutWorkspaceName by calling CSplitByAttributes with sField and
    ''' sPrefix, which defaults to empty; returns 0 on success, 1 otherwise.
    ''' </summary>
    Public Function SplitByAttributes(ByVal sInDatasetName As String, ByVal sOutWorkspaceName _
                                      As String, ByVal sField As String, Optional ByVal sPrefix As String = "") As Integer
        Dim sFunName As String = "SplitByAttributes"
        Dim sSubsysName As String = "编辑功能"
        Dim sSubsysCode As String = "11"
        ' The only handle this command opens; it stays Nothing if the open fails, and
        ' ReleaseDataset skips it.
        Dim tmpInCls As DatasetHandle = Nothing

        Try 'Catch errors that occur during the function execution

            'Initializations
            Dim sMsg As String
            sMsg = String.Empty

            'Obtaining the vector data set 
            tmpInCls = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' A failed open logs the native error and returns 1 before any licence work.
            If tmpInCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                SplitByAttributes = 1
                Exit Try
            End If

            'Situations where a free version does not output the results
            Dim bOutFlag As Boolean
            Dim bLicenseFlag As Boolean
            Dim bEnvFlag As Boolean

            'Check the license
            LicenseChecker.RefreshLicense()
            ' Same weighted licence test; failing it refuses the run before the feature limit is
            ' considered.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseFlag = LicenseChecker.ReportLicenseProblem("Advanced")
                sMsg = vbCrLf & "许可证验证失败，不能进行此操作。" & vbCrLf
                bOutFlag = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    'The feature count is no more than 100
                    Dim lSourceFeatureCount As Long = tmpInCls.ActiveLayer.GetFeatureCount(1)

                    ' Only the one input is counted here; 100 features passes and 101 refuses when
                    ' the licence is not full.
                    If lSourceFeatureCount > 100 Then
                        sMsg = vbCrLf & "操作的数据集要素数超过了最大限制（100个），不能进行此操作。" & vbCrLf
                        bOutFlag = False
                    Else
                        bOutFlag = True
                    End If
                Else
                    sMsg = vbCrLf & "7998"
                    bOutFlag = False
                End If
            Else
                bOutFlag = True
            End If

            'Set the environment
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()
            ' Runs on refused and accepted paths alike; no existing-output check precedes it in
            ' this command.
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()

            'Execute if having license
            If bOutFlag Then
                GeneralConstants.WriteToLogFile("计算开始：" & vbCrLf, sFunName, True)

                'Perform a task according to the properties given 
                Dim bSucceedFlag As Boolean
                ' The Boolean result is the only success signal; no output handle comes back to
                ' dispose.
                bSucceedFlag = DuplicateRemovalTool.CSplitByAttributes(tmpInCls _
                    , sOutWorkspaceName, sField, sPrefix)

                ' This command writes no transaction entries on either outcome, only the general
                ' log lines.
                If bSucceedFlag Then
                    'Return success if the task succeeded
                    GeneralConstants.WriteToLogFile(vbCrLf & "计算成功." & vbCrLf, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning success
                    SplitByAttributes = 0
                    Exit Try
                Else
                    ' sMsg is still empty here because the run was not refused, so the failure log
                    ' carries no detail.
                    GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning error
                    SplitByAttributes = 1
                    Exit Try
                End If
            Else
                ' Refusal path, logging the licence or feature-limit message.
                GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                GeneralConstants.WriteToLogFile("计算完成!", "", False)

                'Returning error
                SplitByAttributes = 1
                Exit Try
            End If

        Catch ex As Exception
            ' An exception is logged with native error text and returns 1; Finally still releases
            ' the input.
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFunName, True)
            SplitByAttributes = 1
            Exit Try
        Finally
            ' Runs on every exit, including the early open failure, where the handle is Nothing.
            ReleaseDataset(tmpInCls)
        End Try

    End Function

    ''' <summary>
    ''' Erases each dataset listed in sInDatasetNames, separated by ";", with the clip dataset,
    ''' writing into sOutWorkspaceName. It shares CBatchClip with BatchClip and differs only in the
    ''' "ERASE_" string passed. sSuffix defaults to empty and bForceTopology to True.
    ''' </summary>
    Public Function BatchErase(ByVal sInDatasetNames As String, ByVal sClipDatasetName As String _
                                 , ByVal sOutWorkspaceName As String _
                                 , Optional ByVal sSuffix As String = "", Optional ByVal bForceTopology As Boolean = True) As Integer
        Dim sFunName As String = "BatchErase"
        Dim sSubsysName As String = "编辑功能"
        Dim sSubsysCode As String = "11"
        ' Only the clip dataset is opened here; the input datasets reach the tool as names.
        Dim tmpClipCls As DatasetHandle = Nothing

        Try 'Catch errors that occur during the function execution

            'Initializations
            Dim sMsg As String
            sMsg = String.Empty

            'Obtaining the vector data set 
            tmpClipCls = DatasetHandle.OpenDataset(sClipDatasetName, "")
            ' A failed open of the clip dataset returns 1 before the licence is checked.
            If tmpClipCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开分割数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                BatchErase = 1
                Exit Try
            End If

            'Situations where a free version does not output the results
            Dim bOutFlag As Boolean
            Dim bLicenseFlag As Boolean
            Dim bEnvFlag As Boolean

            'Check the license
            LicenseChecker.RefreshLicense()
            ' Same weighted licence test as the other commands.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseFlag = LicenseChecker.ReportLicenseProblem("Advanced")
                sMsg = vbCrLf & "许可证验证失败，不能进行此操作。" & vbCrLf
                bOutFlag = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                ' There is no extension path here: any licence level that is not full refuses with
                ' the code 7998, whatever the feature counts.
                sMsg = vbCrLf & "7998"
                bOutFlag = False
            Else
                bOutFlag = True
            End If

            'Set the environment
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()
            ' Runs even when the licence refused the run; there is no existing-output check in
            ' this command.
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()

            'Execute if having license and if the inputs not null
            If bOutFlag Then
                GeneralConstants.WriteToLogFile("计算开始：" & vbCrLf, sFunName, True)

                'Perform a task according to the properties given 
                Dim lstInDTName As List(Of String)
                ' Splits the input names on ";"; an empty list stops with 1 before the tool runs.
                lstInDTName = UpdateRuleParser.SplitList(sInDatasetNames, ";")
                If lstInDTName.Count = 0 Then
                    GeneralConstants.WriteToLogFile("指定裁切的数据集时出现错误或者不存在要裁切的数据集." & NativeMethods.GetLastErrorMessage(), sFunName, False)
                    BatchErase = 1
                    Exit Try
                End If

                'Perform a task according to the properties given 
                Dim bSucceedFlag As Boolean
                ' "ERASE_" is the only argument that differs from the BatchClip call; sSuffix and
                ' bForceTopology are passed as given.
                bSucceedFlag = DuplicateRemovalTool.CBatchClip(tmpClipCls _
                    , lstInDTName, sOutWorkspaceName, sSuffix, "ERASE_", bForceTopology)


                ' No transaction entry is written for this command; only the general log records
                ' the outcome.
                If bSucceedFlag Then
                    'Return success if the task succeeded
                    GeneralConstants.WriteToLogFile(vbCrLf & "计算成功." & vbCrLf, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning success
                    BatchErase = 0
                    Exit Try
                Else
                    ' sMsg is empty on this path since no refusal happened before the tool ran.
                    GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning error
                    BatchErase = 1
                    Exit Try
                End If
            Else
                ' Refusal path, logging the licence message set above.
                GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                GeneralConstants.WriteToLogFile("计算完成!", "", False)

                'Returning error
                BatchErase = 1
                Exit Try
            End If

        Catch ex As Exception
            ' An exception returns 1 and still reaches Finally, which releases the clip dataset.
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFunName, True)
            BatchErase = 1
            Exit Try
        Finally
            ' Releases the clip handle on every exit path.
            ReleaseDataset(tmpClipCls)
        End Try

    End Function

    ''' <summary>
    ''' Clips each dataset listed in sInDatasetNames, separated by ";", with the clip dataset into
    ''' sOutWorkspaceName through the same CBatchClip call as BatchErase, passing "CLIP_" instead.
    ''' Returns 0 on success, 1 otherwise.
    ''' </summary>
    Public Function BatchClip(ByVal sInDatasetNames As String, ByVal sClipDatasetName As String, ByVal sOutWorkspaceName As String _
                                 , Optional ByVal sSuffix As String = "", Optional ByVal bForceTopology As Boolean = True) As Integer
        Dim sFunName As String = "BatchClip"
        Dim sSubsysName As String = "编辑功能"
        Dim sSubsysCode As String = "11"
        Dim tmpClipCls As DatasetHandle = Nothing

        Try 'Catch errors that occur during the function execution

            'Initializations
            Dim sMsg As String
            sMsg = String.Empty

            'Obtaining the vector data set 
            tmpClipCls = DatasetHandle.OpenDataset(sClipDatasetName, "")
            ' A failed open returns 1 before any licence or environment work.
            If tmpClipCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开分割数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                BatchClip = 1
                Exit Try
            End If

            'Situations where a free version does not output the results
            Dim bOutFlag As Boolean
            Dim bLicenseFlag As Boolean
            Dim bEnvFlag As Boolean

            'Check the license
            LicenseChecker.RefreshLicense()
            ' Same weighted licence test; failing it also calls ReportLicenseProblem with
            ' "Advanced".
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseFlag = LicenseChecker.ReportLicenseProblem("Advanced")
                sMsg = vbCrLf & "许可证验证失败，不能进行此操作。" & vbCrLf
                bOutFlag = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                ' Any licence level that is not full refuses here; there is no extension or
                ' feature-count path.
                sMsg = vbCrLf & "7998"
                bOutFlag = False
            Else
                bOutFlag = True
            End If

            'Set the environment
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()
            'Execute if having license and if the inputs not null
            If bOutFlag Then
                GeneralConstants.WriteToLogFile("计算开始：" & vbCrLf, sFunName, True)

                'Perform a task according to the properties given 
                Dim lstInDTName As List(Of String)
                ' An empty list after splitting on ";" returns 1 before CBatchClip is called.
                lstInDTName = UpdateRuleParser.SplitList(sInDatasetNames, ";")
                If lstInDTName.Count = 0 Then
                    GeneralConstants.WriteToLogFile("指定裁切的数据集时出现错误或者不存在要裁切的数据集." & NativeMethods.GetLastErrorMessage(), sFunName, False)
                    BatchClip = 1
                    Exit Try
                End If

                'Perform a task according to the properties given 
                Dim bSucceedFlag As Boolean
                ' "CLIP_" is the argument that distinguishes this call from BatchErase.
                bSucceedFlag = DuplicateRemovalTool.CBatchClip(tmpClipCls _
                    , lstInDTName, sOutWorkspaceName, sSuffix, "CLIP_", bForceTopology)

                ' The Boolean from CBatchClip is the only result; no output handle needs disposing
                ' and no transaction entry is written.
                If bSucceedFlag Then
                    'Return success if the task succeeded
                    GeneralConstants.WriteToLogFile(vbCrLf & "计算成功." & vbCrLf, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning success
                    BatchClip = 0
                    Exit Try
                Else
                    GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning error
                    BatchClip = 1
                    Exit Try
                End If
            Else
                ' Refusal path; sMsg holds the licence message.
                GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                GeneralConstants.WriteToLogFile("计算完成!", "", False)

                'Returning error
                BatchClip = 1
                Exit Try
            End If

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFunName, True)
            BatchClip = 1
            Exit Try
        Finally
            ' Releases the clip handle on every exit path.
            ReleaseDataset(tmpClipCls)
        End Try

    End Function
    ''' <summary>
    ''' Builds the symmetric difference of the input and merge datasets as the new dataset
    ''' sOutFName; bAllAttributes and bForceTopology default to True and go to the tool as given.
    ''' Returns 0 on success, 1 otherwise.
    ''' </summary>
    Public Function SymmetricalDifference(ByVal sInDatasetName As String, ByVal sMergeDatasetName As String _
                                          , ByVal sOutFName As String, Optional ByVal bAllAttributes As Boolean = True, Optional bForceTopology As Boolean = True) As Integer

        Dim sFunName As String = "SymmetricalDifference"
        ' Here sSubsysName is a bare newline and sSubsysCode is "---" followed by a newline; both
        ' are passed to CSymmetricalDifference as they stand.
        Dim sSubsysName As String = vbCrLf
        Dim sSubsysCode As String = "---" & vbCrLf
        Dim tmpInCls As DatasetHandle = Nothing
        Dim tmpMergeCls As DatasetHandle = Nothing

        Try 'Catch errors that occur during the function execution

            'Declarations
            Dim sMsg As String

            'Initializations
            sMsg = String.Empty

            'Try to acquire the input and merge  datasets
            tmpInCls = DatasetHandle.OpenDataset(sInDatasetName, "")
            ' A failed open of the input returns 1 before the merge dataset is opened.
            If tmpInCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                SymmetricalDifference = 1
                Exit Try
            End If

            tmpMergeCls = DatasetHandle.OpenDataset(sMergeDatasetName, "")
            ' Reached with the input already open; Finally releases it.
            If tmpMergeCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开第二个数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                SymmetricalDifference = 1
                Exit Try
            End If

            'Situations where a free version does not output the results
            Dim bOutFlag As Boolean
            Dim sFileGeodatabasePath As String
            Dim bLicenseFlag As Boolean
            Dim bEnvFlag As Boolean

            ' Read before the licence test, so an exception here returns 1 through Catch.
            sFileGeodatabasePath = DatasetKind.CGetParentPath(tmpInCls)
            'Check the license
            LicenseChecker.RefreshLicense()
            ' Same weighted licence test as the other commands.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseFlag = LicenseChecker.ReportLicenseProblem("Advanced")
                sMsg = vbCrLf & "许可证验证失败，不能进行此操作。" & vbCrLf
                bOutFlag = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    'The feature count is no more than 100
                    Dim lSourceFeatureCount As Long = tmpInCls.ActiveLayer.GetFeatureCount(1)
                    Dim lTargetFeatureCount As Long = tmpMergeCls.ActiveLayer.GetFeatureCount(1)
                    ' Both datasets must have at most 100 features under a non-full licence with
                    ' the extension; for example, 100 and 100 runs, while 101 and 5 refuses.
                    If lSourceFeatureCount > 100 Or lTargetFeatureCount > 100 Then
                        sMsg = vbCrLf & "操作的数据集要素数超过了最大限制（100个），不能进行此操作。" & vbCrLf
                        bOutFlag = False
                    Else
                        bOutFlag = True
                    End If
                Else
                    sMsg = vbCrLf & "7998"
                    bOutFlag = False
                End If
            Else
                bOutFlag = True
            End If

            'Determine whether the output result exists
            If bOutFlag Then
                ' An existing output name refuses the run rather than overwriting it.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMsg = vbCrLf & "所要输出的数据集已存在，不能进行此操作。" & vbCrLf
                    bOutFlag = False
                Else
                    bOutFlag = True
                End If
            End If

            'Set the environment
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()

            'Execute if having license and if the inputs not null
            If bOutFlag Then
                GeneralConstants.WriteToLogFile("计算开始：" & vbCrLf, sFunName, True)

                'Perform a task according to the properties given 
                Dim pCDS As DatasetHandle
                ' Returns the output handle, or Nothing when the operation failed.
                pCDS = DuplicateRemovalTool.CSymmetricalDifference(tmpInCls, tmpMergeCls _
                    , sOutFName, bAllAttributes, sSubsysName, sSubsysCode, bForceTopology)

                If pCDS IsNot Nothing Then
                    ' The output is closed here, layer before dataset, because Finally releases
                    ' only the two inputs.
                    pCDS.ActiveLayer.Dispose()
                    pCDS.Dataset.Dispose()

                    'Write to the log file
                    GeneralConstants.WriteTransactionLogEntry(sFunName, sInDatasetName, sOutFName, CStr(True), "", sMergeDatasetName)

                    'Return success if the task succeeded
                    GeneralConstants.WriteToLogFile(vbCrLf & "计算成功." & vbCrLf, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning success
                    SymmetricalDifference = 0
                    Exit Try
                Else
                    'Write to the log file
                    GeneralConstants.WriteTransactionLogEntry(sFunName, sInDatasetName, sOutFName, CStr(False), "", sMergeDatasetName)

                    ' sMsg is empty on this path, so the failure log carries no refusal detail.
                    GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning error
                    SymmetricalDifference = 1
                    Exit Try
                End If
            Else
                ' Refusal path: licence, feature-limit, 7998 or existing-output message, with no
                ' transaction entry.
                GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                GeneralConstants.WriteToLogFile("计算完成!", "", False)

                'Returning error
                SymmetricalDifference = 1
                Exit Try
            End If

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFunName, True)
            SymmetricalDifference = 1
            Exit Try
        Finally
            ' Releases both inputs on every exit path, the input before the merge dataset.
            ReleaseDataset(tmpInCls)
            ReleaseDataset(tmpMergeCls)
        End Try

    End Function

    ''' <summary>
    ''' Merges the input and merge datasets into the new dataset sOutFName, with sMergePriority
    ''' choosing the merge option; bAllAttributes and bForceTopology default to True. Returns 0 on
    ''' success, 1 otherwise.
    ''' </summary>
    Public Function AdvancedMerge(ByVal sInDatasetName As String, ByVal sMergeDatasetName As String _
                                  , ByVal sOutFName As String, ByVal sMergePriority As String, Optional ByVal bAllAttributes As Boolean = True, Optional bForceTopology As Boolean = True) As Integer
        Dim sFunName As String = "AdvancedMerge"
        Dim sSubsysName As String = "编辑功能"
        Dim sSubsysCode As String = vbNewLine & "---" & vbNewLine
        Dim tmpInCls As DatasetHandle = Nothing
        Dim tmpMergeCls As DatasetHandle = Nothing

        Try 'Catch errors that occur during the function execution

            'Declarations
            Dim sMsg As String

            'Initializations
            sMsg = String.Empty

            'Try to acquire the input and merge  datasets
            tmpInCls = DatasetHandle.OpenDataset(sInDatasetName, "")
            If tmpInCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                AdvancedMerge = 1
                Exit Try
            End If

            ' Reached with the input already open, so a failure here still releases it in Finally.
            tmpMergeCls = DatasetHandle.OpenDataset(sMergeDatasetName, "")
            If tmpMergeCls Is Nothing Then
                GeneralConstants.WriteToLogFile(vbCrLf & "打开分割数据集时出现错误, " & NativeMethods.GetLastErrorMessage(), sFunName, False)
                AdvancedMerge = 1
                Exit Try
            End If

            'The operation parameters
            Dim sFileGeodatabasePath As String
            ' Read before the priority is parsed, so an exception from this call returns 1 through
            ' Catch.
            sFileGeodatabasePath = DatasetKind.CGetParentPath(tmpInCls)

            ' The priority is matched case-insensitively through UCase: "none" gives -1, "First"
            ' 0, "LAST" 1 and "new" 2.
            Dim iMergeOption As Short
            'Switch between the different priorities
            Select Case UCase(sMergePriority)
                Case "NONE"
                    iMergeOption = -1
                Case "FIRST"
                    iMergeOption = 0
                Case "LAST"
                    iMergeOption = 1
                Case "NEW"
                    iMergeOption = 2
                Case Else
                    ' Any other value, including an empty string, returns 1 before the licence is
                    ' refreshed; Finally still releases both datasets.
                    GeneralConstants.WriteToLogFile("计算失败,请定义参数." & NativeMethods.GetLastErrorMessage(), sFunName, False)
                    AdvancedMerge = 1
                    Exit Try
            End Select

            'Situations where a free version does not output the results
            Dim bOutFlag As Boolean
            Dim bLicenseFlag As Boolean
            Dim bEnvFlag As Boolean
            'Check the license
            LicenseChecker.RefreshLicense()
            ' Same weighted licence test, run only after a valid priority was given.
            If Not (2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9) = 10) Then
                bLicenseFlag = LicenseChecker.ReportLicenseProblem("Advanced")
                sMsg = vbCrLf & "许可证验证失败，不能进行此操作。" & vbCrLf
                bOutFlag = False
            ElseIf Not LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) Then
                If LicenseState.HasExtension Then
                    'The feature count is no more than 100
                    Dim lSourceFeatureCount As Long = tmpInCls.ActiveLayer.GetFeatureCount(1)
                    Dim lTargetFeatureCount As Long = tmpMergeCls.ActiveLayer.GetFeatureCount(1)
                    ' Under a non-full licence with the extension, either dataset above 100
                    ' features refuses; 100 passes.
                    If lSourceFeatureCount > 100 Or lTargetFeatureCount > 100 Then
                        sMsg = vbCrLf & "操作的数据集要素数超过了最大限制（100个），不能进行此操作。" & vbCrLf
                        bOutFlag = False
                    Else
                        bOutFlag = True
                    End If
                Else
                    sMsg = vbCrLf & "7998"
                    bOutFlag = False
                End If
            Else
                bOutFlag = True
            End If

            'Determine whether the output result exists
            If bOutFlag Then
                ' An existing output refuses the merge rather than replacing it.
                If DatasetHandle.OutputExists(sOutFName) Then
                    sMsg = vbCrLf & "所要输出的数据集已存在，不能进行此操作。" & vbCrLf
                    bOutFlag = False
                Else
                    bOutFlag = True
                End If
            End If

            'Set the environment
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()
            bEnvFlag = EnvironmentSetup.InitializeEnvironment()
            'Execute if having license and if the inputs not null
            If bOutFlag Then
                GeneralConstants.WriteToLogFile("计算开始：" & vbCrLf, sFunName, True)

                'Perform a task according to the properties given 
                Dim pCDS As DatasetHandle
                ' The parsed option goes to the tool as a Short; the tool returns the output
                ' handle or Nothing.
                pCDS = DuplicateRemovalTool.CAdvancedMerge(tmpInCls, tmpMergeCls _
                    , sOutFName, iMergeOption, bAllAttributes, bForceTopology)


                If pCDS IsNot Nothing Then
                    ' Closes the output, layer first, because Finally releases only the two
                    ' inputs.
                    pCDS.ActiveLayer.Dispose()
                    pCDS.Dataset.Dispose()

                    'Write to the log file
                    GeneralConstants.WriteTransactionLogEntry(sFunName, sInDatasetName, sOutFName, CStr(True), "", sMergeDatasetName)

                    'Return success if the task succeeded
                    GeneralConstants.WriteToLogFile(vbCrLf & "计算成功." & vbCrLf, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning success
                    AdvancedMerge = 0
                    Exit Try
                Else
                    'Write to the log file
                    GeneralConstants.WriteTransactionLogEntry(sFunName, sInDatasetName, sOutFName, CStr(False), "", sMergeDatasetName)

                    ' sMsg is still empty on this path, since no refusal came before the tool ran.
                    GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                    GeneralConstants.WriteToLogFile("计算完成!", "", False)

                    'Returning error
                    AdvancedMerge = 1
                    Exit Try
                End If
            Else
                ' Refusal path with the licence, feature-limit, 7998 or existing-output message.
                GeneralConstants.WriteToLogFile("计算失败" & vbCrLf & sMsg, sFunName, True)
                GeneralConstants.WriteToLogFile("计算完成!", "", False)

                'Returning error
                AdvancedMerge = 1
                Exit Try
            End If

        Catch ex As Exception
            GeneralConstants.WriteToLogFile(ex.Message & NativeMethods.GetLastErrorMessage(), sFunName, True)
            AdvancedMerge = 1
            Exit Try
        Finally
            ' Releases both inputs on every exit path, including an unknown priority.
            ReleaseDataset(tmpInCls)
            ReleaseDataset(tmpMergeCls)
        End Try

    End Function

    ' Releases the layer before its owning dataset, as done for the output handles above.
    Private Shared Sub ReleaseDataset(ByVal pDS As DatasetHandle)
        ' Returning early on Nothing lets every Finally block pass handles whose open failed or
        ' never ran; the layer and the dataset are each checked separately, so a handle with only
        ' one of them still has that one disposed.
        If pDS Is Nothing Then Return
        If pDS.ActiveLayer IsNot Nothing Then pDS.ActiveLayer.Dispose()
        If pDS.Dataset IsNot Nothing Then pDS.Dataset.Dispose()
    End Sub

End Class
End Namespace
