' Takes service URLs, dataset names and file paths and either brings layers into a workspace or
' writes an opened dataset out, through helpers in PostGisTransfer, FormatConverter,
' GenerateConverter and XmlCache. Each entry point follows one order: check its own inputs,
' refresh and test the licence, initialise the environment, then make a single helper call whose
' result picks the return code, 0 for success and 1 for any failure. Progress and failure go
' through GeneralConstants.WriteToLogFile, and runs that reach the licence decision without an
' exception end with the closing line GetString(55933). GetLastError reads that log back to
' explain a 1. Any dataset handle opened here is passed to ReleaseDataset in a Finally block.
Imports System.IO
Imports DataAccess
Imports OSGeo.OSR

Namespace AlneRix
Partial Public Class CYVOVOOutRun

    'Catalog
    'Import REST Layer to File Geodatabase Feature Class
    Public Function ImportRESTLayer(ByVal sURL As String,
                                    ByVal sInLayerName As String,
                                    ByVal sOutFName As String,
                                    Optional ByVal sWhere As String = "",
                                    Optional ByVal sEnvelope As String = "",
                                    Optional ByVal sUserName As String = "",
                                    Optional ByVal sPassword As String = "") As Integer
        ' Returns 0 only when a full licence is present and PostGisTransfer.ImportRestLayer
        ' returns True. A failed licence, a False transfer result or any exception gives 1. The
        ' sub name fetched here tags every log entry this call writes.
        Dim pSubName As System.String = StringDecoder.GetString(61081)
        Dim sProcName As String = StringDecoder.GetString(49830)
        Dim sProcInfo As String = StringDecoder.GetString(2640)
        Try
            Dim sMsg As System.String
            Dim sLicenseStatus As String
            Dim bCheckLicense As Boolean
            Dim bValidLicense As Boolean
            Dim bEnvironment As Boolean
            Dim pEnvelope As Envelope
            Dim bOK As Boolean
            sLicenseStatus = String.Empty
            ' The licence is refreshed on every call, before any licence value below is tested.
            LicenseChecker.RefreshLicense()
            ' The license passes this first test only when 2 * CountBuffer(5) + CountBuffer(2) +
            ' CountBuffer(9) totals exactly 10. For example, values 4, 1 and 1 give 8 + 1 + 1 = 10
            ' and go on to the key check, while 4, 1 and 2 give 11 and fail. On failure the
            ' ReportLicenseProblem result in bCheckLicense does not change the outcome.
            If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) = 10) = False Then
                bCheckLicense = LicenseChecker.ReportLicenseProblem(StringDecoder.GetString(41751))
                sLicenseStatus = StringDecoder.GetString(55714)
                bValidLicense = False
            Else
                ' In this second stage only a full licence level passes. HasExtension is not
                ' consulted, so an extension alone cannot run this import, unlike the format
                ' converters further down. Each failing stage leaves its own text in
                ' sLicenseStatus, and that text is appended to the failure message below.
                If (LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False) Then
                    sLicenseStatus = StringDecoder.GetString(55866)
                    bValidLicense = False
                Else
                    bValidLicense = True
                End If
            End If
            ' Environment setup runs after the licence decision, whether the licence passed or
            ' not. It comes before the start entry and before the transfer call.
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            If (bValidLicense = True) Then
                ' Start entry for the run, tagged with pSubName. The success or failure entry
                ' written below pairs with it.
                sMsg = StringDecoder.GetString(42845)
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                ' The envelope text is parsed with GetString(5708), the same separator the
                ' multi-layer import uses to split its layer list. The parsed Envelope goes to the
                ' transfer together with sWhere and the credentials.
                pEnvelope = NativeMethods.ParseEnvelope(sEnvelope, StringDecoder.GetString(5708))
                ' The final True argument appears only in this single-layer call. ImportRestLayers
                ' in the next method takes no such argument.
                bOK = PostGisTransfer.ImportRestLayer(sURL, sInLayerName, sOutFName,
                            sWhere, pEnvelope,
                            sUserName, sPassword,
                            True)
                If (bOK = True) Then
                    sMsg = StringDecoder.GetString(55914)
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   pSubName,
                                   True)
                    ' Each outcome of this method that reaches the licence decision ends with this
                    ' closing line, written with an empty sub name. GetLastError skips exactly
                    ' this text when it searches the log backwards, so the line above it is taken
                    ' as the reason.
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Successful
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   "",
                                   False)
                    ImportRESTLayer = 0 '0  'Successful Return
                    Exit Function
                Else
                    ' sLicenseStatus is still String.Empty here, because it is only set when a
                    ' licence stage fails. A transfer failure after a passed licence therefore
                    ' logs only the GetString(36796) text.
                    sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   pSubName,
                                   True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful, but return Error Message
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   "",
                                   False)
                    ImportRESTLayer = 1 '1  'failure
                    Exit Function
                End If
            Else
                ' Licence failure path. The failure text is followed by the status text of the
                ' stage that failed, so the log tells a failed first-stage test apart from a
                ' licence level that is not full.
                sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful
                bRet = GeneralConstants.WriteToLogFile(sMsg,
                                    "",
                                    False)
                ImportRESTLayer = 1 '1  'Failure
                Exit Function
            End If
        Catch ex As System.Exception
            Dim sMsg As System.String
            Dim bRet As Boolean
            ' Any exception from parsing, setup or the transfer lands here. The message is the
            ' exception text with NativeMethods.GetLastErrorMessage() appended. No closing line is
            ' written, so GetLastError would return this line.
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
            ImportRESTLayer = 1 '1 'failure
            Exit Function
        Finally
            'Nothing
        End Try
    End Function

    'Import Multiple REST Layers to a File GDB or SDE
    Public Function ImportMultipleRESTLayers(ByVal sURL As String,
                                             ByVal sInLayerList As String,
                                             ByVal sOutWorkspaceName As String,
                                             Optional ByVal sEnvelope As String = "",
                                             Optional ByVal sUserName As String = "",
                                             Optional ByVal sPassword As String = "") As Integer
        ' sWhere is fixed as empty, so no attribute filter is applied to any layer. As in the
        ' single-layer import, user name and password are passed through to the transfer.
        Dim pSubName As System.String = StringDecoder.GetString(61112)
        ' Same flow as ImportRESTLayer, but sInLayerList names several layers that go to one
        ' workspace in a single ImportRestLayers call. A return of 0 means that one call returned
        ' True.
        Dim sProcName As String = StringDecoder.GetString(49642)
        Dim sProcInfo As String = StringDecoder.GetString(2640)
        Dim bValidLicense As Boolean
        Dim sWhere As String = ""
        Try
            Dim sMsg As System.String
            Dim sLicenseStatus As String
            Dim bCheckLicense As Boolean
            Dim bEnvironment As Boolean
            Dim pEnvelope As Envelope
            Dim pListOfCatalogPaths As System.Collections.Generic.List(Of String)
            Dim bOK As Boolean
            sLicenseStatus = String.Empty


            LicenseChecker.RefreshLicense()
            ' Same two-stage licence test as the single-layer import. The weighted CountBuffer sum
            ' must be 10, and then the level must be full; an extension alone is not enough here.
            If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) = 10) = False Then
                bCheckLicense = LicenseChecker.ReportLicenseProblem(StringDecoder.GetString(41751))
                sLicenseStatus = StringDecoder.GetString(55714)
                bValidLicense = False
            Else
                If (LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False) Then
                    sLicenseStatus = StringDecoder.GetString(55866)
                    bValidLicense = False
                Else
                    bValidLicense = True
                End If
            End If
            ' As in the other entry points, setup happens after the licence decision and before
            ' any logging of the run start.
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            If (bValidLicense = True) Then
                sMsg = StringDecoder.GetString(42845)
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                pEnvelope = NativeMethods.ParseEnvelope(sEnvelope, StringDecoder.GetString(5708))
                ' The layer list is split with the same separator as the envelope, so a caller
                ' builds both strings the same way. The resulting List(Of String) goes straight
                ' into ImportRestLayers.
                pListOfCatalogPaths = UpdateRuleParser.SplitList(sInLayerList, StringDecoder.GetString(5708))
                ' One call covers all layers, so its boolean is the only success signal. When it
                ' returns False, this method cannot report which layer failed.
                bOK = PostGisTransfer.ImportRestLayers(sURL, pListOfCatalogPaths, sOutWorkspaceName,
                            sWhere, pEnvelope,
                            sUserName, sPassword)
                If (bOK = True) Then
                    sMsg = StringDecoder.GetString(55914)
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   pSubName,
                                   True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Successful
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   "",
                                   False)
                    ImportMultipleRESTLayers = 0 '0  'Successful Return
                    Exit Function
                Else
                    ' The licence passed on this path, so sLicenseStatus is empty and only the
                    ' GetString(36796) text precedes the closing line.
                    sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   pSubName,
                                   True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful, but return Error Message
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   "",
                                   False)
                    ImportMultipleRESTLayers = 1 '1  'failure
                    Exit Function
                End If
            Else
                sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful
                bRet = GeneralConstants.WriteToLogFile(sMsg,
                                    "",
                                    False)
                ImportMultipleRESTLayers = 1 '1  'Failure
                Exit Function
            End If
        Catch ex As System.Exception
            Dim sMsg As System.String
            Dim bRet As Boolean
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
            ImportMultipleRESTLayers = 1 '1 'failure
            Exit Function
        Finally
            'Nothing
        End Try
    End Function


    'Import Features from WFS to File Geodatabase Feature Class
    Public Function ImportWFSLayers(ByVal sURL As String,
                                    ByVal sInLayerList As String,
                                    ByVal sOutWorkspaceName As String,
                                    Optional ByVal sUserName As String = "",
                                    Optional ByVal sPass As String = "") As Integer
        ' Service import without an envelope or an attribute filter. Layer names are split from
        ' sInLayerList and sent with the credentials to PostGisTransfer.ImportWfsLayers. A full
        ' licence level is required, as for the REST imports.
        Dim pSubName As System.String = StringDecoder.GetString(61161)
        Dim sProcName As String = StringDecoder.GetString(47713)
        Dim sProcInfo As String = StringDecoder.GetString(2640)
        Try
            Dim sMsg As System.String
            Dim sLicenseStatus As String
            Dim bCheckLicense As Boolean
            Dim bValidLicense As Boolean
            Dim bEnvironment As Boolean
            Dim pListOfNames As System.Collections.Generic.List(Of String)
            Dim bOK As Boolean
            sLicenseStatus = String.Empty


            LicenseChecker.RefreshLicense()
            ' Same weighted-sum test as the REST imports. A sum other than 10 fails before the
            ' licence level is read.
            If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) = 10) = False Then
                bCheckLicense = LicenseChecker.ReportLicenseProblem(StringDecoder.GetString(41751))
                sLicenseStatus = StringDecoder.GetString(55714)
                bValidLicense = False
            Else
                If (LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False) Then
                    sLicenseStatus = StringDecoder.GetString(55866)
                    bValidLicense = False
                Else
                    bValidLicense = True
                End If
            End If
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            If (bValidLicense = True) Then
                sMsg = StringDecoder.GetString(42845)
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)

                ' Uses the same separator as the REST layer list, so one list format serves both
                ' services.
                pListOfNames = UpdateRuleParser.SplitList(sInLayerList, StringDecoder.GetString(5708))
                ' The boolean result alone sets the return code. True gives 0; False gives 1 with
                ' the GetString(36796) text.
                bOK = PostGisTransfer.ImportWfsLayers(sURL, pListOfNames, sOutWorkspaceName, sUserName, sPass)
                If (bOK = True) Then
                    sMsg = StringDecoder.GetString(55914)
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   pSubName,
                                   True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Successful
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   "",
                                   False)
                    ImportWFSLayers = 0 '0  'Successful Return
                    Exit Function
                Else
                    sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   pSubName,
                                   True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful, but return Error Message
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   "",
                                   False)
                    ImportWFSLayers = 1 '1  'failure
                    Exit Function
                End If
            Else
                sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful
                bRet = GeneralConstants.WriteToLogFile(sMsg,
                                    "",
                                    False)
                ImportWFSLayers = 1 '1  'Failure
                Exit Function
            End If
        Catch ex As System.Exception
            Dim sMsg As System.String
            Dim bRet As Boolean
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
            ImportWFSLayers = 1 '1 'failure
            Exit Function
        Finally
            'Nothing
        End Try
    End Function


    'Export to GML Format from File Geodatabase Feature Dataset, Feature Class, or Table
    Public Function ImportFromGML(ByVal sInDatasetName As String,
                                  ByVal sOutFName As String) As Integer
        ' Opens sInDatasetName and passes the handle with sOutFName to FormatConverter.ToGml. The
        ' dataset is opened before the licence test, so a bad name fails early with a log entry
        ' and no licence work. The handle is released in Finally on every exit.
        Dim pSubName As System.String = StringDecoder.GetString(61192)
        Dim sProcName As String = StringDecoder.GetString(61219)
        Dim sProcInfo As String = StringDecoder.GetString(2640)
        Dim bValidLicense As Boolean
        Dim bCopyFeatures As Boolean = False
        Dim bCopyFeaturesAsIs As Boolean = False
        ' Initialised to Nothing outside Try so the Finally block can reach it, even when
        ' OpenDataset throws before assigning a value.
        Dim pInDS As DatasetHandle = Nothing
        Try
            Dim sMsg As System.String
            Dim sLicenseStatus As String
            Dim bCheckLicense As Boolean
            Dim bEnvironment As Boolean
            Dim bOK As Boolean
            sLicenseStatus = String.Empty

            ' Uses the single-argument overload. ExportToGeoJson, Generate and Ungenerate pass a
            ' second, empty argument.
            pInDS = DatasetHandle.OpenDataset(sInDatasetName)
            ' A failed open is logged under pSubName with the third argument False, without a
            ' start entry or a closing line, and the method returns 1. Finally still runs, because
            ' Exit Function inside Try passes through Finally.
            If (pInDS Is Nothing) Then
                sMsg = StringDecoder.GetString(14454) & NativeMethods.GetLastErrorMessage()
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   False)
                ImportFromGML = 1 '1  'failure
                Exit Function
            End If

            ' The licence is only refreshed once the input has opened, so an unreadable input
            ' never reaches the licence code.
            LicenseChecker.RefreshLicense()
            If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) = 10) = False Then
                bCheckLicense = LicenseChecker.ReportLicenseProblem(StringDecoder.GetString(41751))
                sLicenseStatus = StringDecoder.GetString(55714)
                bValidLicense = False
            Else
                ' A licence level that is not full still passes here when
                ' LicenseState.HasExtension is true. The status text is set only when both checks
                ' fail, so a conversion failure after an extension pass logs no status text.
                If (LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False) Then
                    If (LicenseState.HasExtension) Then
                        bValidLicense = True
                    Else
                        sLicenseStatus = StringDecoder.GetString(55866)
                        bValidLicense = False
                    End If
                Else
                    bValidLicense = True
                End If
            End If
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            If (bValidLicense = True) Then
                sMsg = StringDecoder.GetString(42845)
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                    pSubName,
                                    True)
                ' ToGml receives the open handle, not the name. The dataset stays open through the
                ' conversion and is released only afterwards, in Finally.
                bOK = FormatConverter.ToGml(pInDS, sOutFName)
                If (bOK = True) Then
                    sMsg = StringDecoder.GetString(55914)
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Successful
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    ImportFromGML = 0 '0  'Successful Return
                    Exit Function
                Else
                    sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful, but return Error Message
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    ImportFromGML = 1 '1  'failure
                    Exit Function
                End If

            Else
                sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful
                bRet = GeneralConstants.WriteToLogFile(sMsg,
                                    "",
                                    False)
                ImportFromGML = 1 '1  'Failure
                Exit Function
            End If
        Catch ex As System.Exception
            Dim sMsg As System.String
            Dim bRet As Boolean
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
            ImportFromGML = 1 '1 'failure
            Exit Function
        Finally
            ' Runs after every return path of this method, including the early return on a failed
            ' open, when pInDS is still Nothing.
            ReleaseDataset(pInDS)
        End Try
    End Function

    '***************************************************************************************************************************************************
    'OpenStreetMap OSM
    'Export to OSM Format from File Geodatabase Feature Class
    Public Function ImportFromOSM(ByVal sInDatasetName As String,
                                  ByVal sOutFName As String,
                                  Optional ByVal sGeometryType As String = "All") As Integer
        ' Same shape as ImportFromGML, with sGeometryType passed on to FormatConverter.ToOsm. When
        ' the caller omits it, the default "All" is forwarded unchanged.
        Dim pSubName As System.String = StringDecoder.GetString(61250)
        Dim sProcName As String = StringDecoder.GetString(61277)
        Dim sProcInfo As String = StringDecoder.GetString(2640)
        Dim bValidLicense As Boolean
        Dim bCopyFeatures As Boolean = False
        Dim bCopyFeaturesAsIs As Boolean = False
        Dim pInDS As DatasetHandle = Nothing
        Try
            Dim sMsg As System.String
            Dim sLicenseStatus As String
            Dim bCheckLicense As Boolean
            Dim bEnvironment As Boolean
            Dim bOK As Boolean
            sLicenseStatus = String.Empty


            ' The input must open before the licence is checked. A failed open returns 1 without
            ' reaching the licence test.
            pInDS = DatasetHandle.OpenDataset(sInDatasetName)
            If (pInDS Is Nothing) Then
                sMsg = StringDecoder.GetString(14454) & NativeMethods.GetLastErrorMessage()
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   False)
                ImportFromOSM = 1 '1  'failure
                Exit Function
            End If

            LicenseChecker.RefreshLicense()
            If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) = 10) = False Then
                bCheckLicense = LicenseChecker.ReportLicenseProblem(StringDecoder.GetString(41751))
                sLicenseStatus = StringDecoder.GetString(55714)
                bValidLicense = False
            Else
                If (LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False) Then
                    ' Extension path: a licence level that is not full still passes when
                    ' HasExtension is true, and sLicenseStatus stays empty.
                    If (LicenseState.HasExtension) Then
                        bValidLicense = True
                    Else
                        sLicenseStatus = StringDecoder.GetString(55866)
                        bValidLicense = False
                    End If
                Else
                    bValidLicense = True
                End If
            End If
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            If (bValidLicense = True) Then
                sMsg = StringDecoder.GetString(42845)
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                    pSubName,
                                    True)
                ' sGeometryType is forwarded as given. This method makes no check on its value.
                bOK = FormatConverter.ToOsm(pInDS, sOutFName, sGeometryType)
                If (bOK = True) Then
                    sMsg = StringDecoder.GetString(55914)
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Successful
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    ImportFromOSM = 0 '0  'Successful Return
                    Exit Function
                Else
                    sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful, but return Error Message
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    ImportFromOSM = 1 '1  'failure
                    Exit Function
                End If

            Else
                sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful
                bRet = GeneralConstants.WriteToLogFile(sMsg,
                                    "",
                                    False)
                ImportFromOSM = 1 '1  'Failure
                Exit Function
            End If
        Catch ex As System.Exception
            Dim sMsg As System.String
            Dim bRet As Boolean
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
            ImportFromOSM = 1 '1 'failure
            Exit Function
        Finally
            ' Releases the input handle on every exit, including the failed-open case where it is
            ' Nothing.
            ReleaseDataset(pInDS)
        End Try
    End Function



    '***************************************************************************************************************************************************
    'GeoJson
    'Export to GeoJson Format from File Geodatabase Feature Class
    Public Function ExportToGeoJson(ByVal sInDatasetName As String,
                                    ByVal sOutFName As String) As Integer
        ' Passes the opened dataset with sOutFName to FormatConverter.ToGeoJson behind three
        ' licence gates. The weighted sum must be 10; the level must be full or HasExtension true;
        ' and the output must not pass the DatasetHandle.IsOfType test with GetString(189), which
        ' the code marks as a paid feature.
        Dim pSubName As System.String = StringDecoder.GetString(61332)
        Dim sProcName As String = StringDecoder.GetString(61363)
        Dim sProcInfo As String = StringDecoder.GetString(34860)
        Dim pInDS As DatasetHandle = Nothing
        Try
            Dim sMsg As System.String
            Dim sLicenseStatus As String
            Dim bCheckLicense As Boolean
            Dim bValidLicense As Boolean
            Dim bEnvironment As Boolean
            Dim bOK As Boolean
            sLicenseStatus = String.Empty


            ' Two-argument overload with an empty second argument, as in Ungenerate and in the
            ' reference dataset of Generate.
            pInDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            If (pInDS Is Nothing) Then
                sMsg = StringDecoder.GetString(14454) & NativeMethods.GetLastErrorMessage()
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   False)
                ExportToGeoJson = 1 '1  'failure
                Exit Function
            End If

            ' Refreshed only after the input has opened, as in the other converters.
            LicenseChecker.RefreshLicense()
            If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) = 10) = False Then
                bCheckLicense = LicenseChecker.ReportLicenseProblem(StringDecoder.GetString(41751))
                sLicenseStatus = StringDecoder.GetString(55714)
                bValidLicense = False
            Else
                ' sLicenseStatus is set whenever the level is not full, even when HasExtension
                ' then lets the run continue. A later ToGeoJson failure therefore logs this status
                ' text after the GetString(36796) text.
                If (LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False) Then
                    sLicenseStatus = StringDecoder.GetString(55866)
                    If (LicenseState.HasExtension) Then
                        bValidLicense = True
                    Else
                        bValidLicense = False
                    End If
                Else
                    bValidLicense = True
                End If
            End If
            ' Third gate, applied only after a licence pass. Example: a full licence with an
            ' output that matches IsOfType returns 1 with the paid-feature status. An extension
            ' licence with a non-matching output continues, still holding the not-full status
            ' text.
            If (bValidLicense = True) Then
                If (DatasetHandle.IsOfType(sOutFName, StringDecoder.GetString(189))) Then
                    sLicenseStatus = StringDecoder.GetString(55887)  'paid feature
                    bValidLicense = False
                Else
                    bValidLicense = True
                End If
            End If
            ' Setup comes after all three gates have been decided, whatever their result.
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            If (bValidLicense = True) Then
                sMsg = StringDecoder.GetString(42845)
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                    pSubName,
                                    True)
                ' The handle opened above is the source. The output name is used only here and in
                ' the type test.
                bOK = FormatConverter.ToGeoJson(pInDS, sOutFName)
                If (bOK = True) Then
                    sMsg = StringDecoder.GetString(55914)
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Successful
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    ExportToGeoJson = 0 '0  'Successful Return
                    Exit Function
                Else
                    sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful, but return Error Message
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    ExportToGeoJson = 1 '1  'failure
                    Exit Function
                End If

            Else
                sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful
                bRet = GeneralConstants.WriteToLogFile(sMsg,
                                    "",
                                    False)
                ExportToGeoJson = 1 '1  'Failure
                Exit Function
            End If
        Catch ex As System.Exception
            Dim sMsg As System.String
            Dim bRet As Boolean
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
            ExportToGeoJson = 1 '1 'failure
            Exit Function
        Finally
            ReleaseDataset(pInDS)
        End Try
    End Function

    'Export to GeoJson Format from File Geodatabase Feature Dataset, Feature Class, or Table
    Public Function ImportFromGeoJson(ByVal sInDatasetName As String,
                                      ByVal sOutFName As String,
                                      Optional ByVal sGeometryType As String = "All") As Integer
        ' Follows the ImportFromOSM path. It opens the input, accepts a full licence or an
        ' extension, and calls FormatConverter.FromGeoJson with sGeometryType. There is no
        ' output-type gate here.
        Dim pSubName As System.String = StringDecoder.GetString(61398)
        Dim sProcName As String = StringDecoder.GetString(61433)
        Dim sProcInfo As String = StringDecoder.GetString(2640)
        Dim bValidLicense As Boolean
        Dim bCopyFeatures As Boolean = False
        Dim bCopyFeaturesAsIs As Boolean = False
        Dim pInDS As DatasetHandle = Nothing
        Try
            Dim sMsg As System.String
            Dim sLicenseStatus As String
            Dim bCheckLicense As Boolean
            Dim bEnvironment As Boolean
            Dim bOK As Boolean
            sLicenseStatus = String.Empty

            pInDS = DatasetHandle.OpenDataset(sInDatasetName)
            If (pInDS Is Nothing) Then
                sMsg = StringDecoder.GetString(14454) & NativeMethods.GetLastErrorMessage()
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   False)
                ImportFromGeoJson = 1 '1  'failure
                Exit Function
            End If

            ' Same refresh and weighted-sum test as the other entry points. The input has already
            ' opened at this point.
            LicenseChecker.RefreshLicense()
            If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) = 10) = False Then
                bCheckLicense = LicenseChecker.ReportLicenseProblem(StringDecoder.GetString(41751))
                sLicenseStatus = StringDecoder.GetString(55714)
                bValidLicense = False
            Else
                If (LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False) Then
                    ' The status text is set only when both the full level and the extension fail.
                    ' In ExportToGeoJson, by contrast, it is set for any level that is not full.
                    If (LicenseState.HasExtension) Then
                        bValidLicense = True
                    Else
                        sLicenseStatus = StringDecoder.GetString(55866)
                        bValidLicense = False
                    End If
                Else
                    bValidLicense = True
                End If
            End If
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            If (bValidLicense = True) Then
                sMsg = StringDecoder.GetString(42845)
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                    pSubName,
                                    True)
                ' FromGeoJson gets the handle, the output name and the geometry type, and its
                ' boolean alone picks 0 or 1.
                bOK = FormatConverter.FromGeoJson(pInDS, sOutFName, sGeometryType)
                If (bOK = True) Then
                    sMsg = StringDecoder.GetString(55914)
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Successful
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    ImportFromGeoJson = 0 '0  'Successful Return
                    Exit Function
                Else
                    sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful, but return Error Message
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    ImportFromGeoJson = 1 '1  'failure
                    Exit Function
                End If

            Else
                sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful
                bRet = GeneralConstants.WriteToLogFile(sMsg,
                                    "",
                                    False)
                ImportFromGeoJson = 1 '1  'Failure
                Exit Function
            End If
        Catch ex As System.Exception
            Dim sMsg As System.String
            Dim bRet As Boolean
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
            ImportFromGeoJson = 1 '1 'failure
            Exit Function
        Finally
            ReleaseDataset(pInDS)
        End Try
    End Function

    'Generate Format to File Geodatabase Feature Class
    Public Function Generate(ByVal sInFileName As String,
                              ByVal sOutFName As String,
                              ByVal sGeometryType As String,
                              ByVal bAttributes As Boolean,
                              Optional ByVal bZ As Boolean = False,
                              Optional ByVal bM As Boolean = False,
                              Optional ByVal sReferenceDatasetName As String = "",
                              Optional ByVal bForce As Boolean = False) As Integer
        ' Reads sInFileName through GenerateConverter.ReadGenerate into the output named
        ' sOutFName. The optional reference dataset is used only for its spatial reference.
        ' Success is judged by a non-Nothing handle rather than a boolean, and both outcomes go to
        ' the transaction log as well as the run log. The same three licence gates as
        ' ExportToGeoJson apply.
        Dim pSubName As System.String = StringDecoder.GetString(35493)
        Dim sProcName As String = StringDecoder.GetString(35493)
        Dim sProcInfo As String = StringDecoder.GetString(61472)
        ' Declared outside Try so Finally can release it. It stays Nothing when no reference name
        ' is given.
        Dim pReferenceDS As DatasetHandle = Nothing
        Try
            Dim sMsg As System.String
            Dim sLicenseStatus As String
            Dim bCheckLicense As Boolean
            Dim bValidLicense As Boolean
            Dim bEnvironment As Boolean
            Dim pReferenceSR As SpatialReference
            Dim pFC As DatasetHandle
            ' Trim is applied to the Length number, so the test compares that number's text with
            ' 0. An empty name gives Length 0 and text "0", so no dataset is opened; an
            ' 8-character name gives "8" and OpenDataset is called. A Nothing argument throws here
            ' and ends in the Catch block with 1.
            If (Trim(sReferenceDatasetName.Length) = 0) Then
                pReferenceDS = Nothing
            Else
                pReferenceDS = DatasetHandle.OpenDataset(sReferenceDatasetName, "")
            End If
            ' A missing reference, whether not given or not opened, is only logged with the third
            ' argument False. The run continues with ReadGenerate receiving Nothing for the
            ' OSGeo.OSR SpatialReference.
            If (pReferenceDS Is Nothing) Then
                sMsg = StringDecoder.GetString(61499) & NativeMethods.GetLastErrorMessage()
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   False)
                pReferenceSR = Nothing
            Else
                ' The spatial reference is taken from the reference dataset's active layer. The
                ' dataset itself stays open until Finally.
                pReferenceSR = pReferenceDS.ActiveLayer.GetSpatialRef()
            End If
            sLicenseStatus = String.Empty

            ' The licence test runs after the reference lookup, so a reference that fails to open
            ' is logged even when the licence later fails.
            LicenseChecker.RefreshLicense()
            If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) = 10) = False Then
                bCheckLicense = LicenseChecker.ReportLicenseProblem(StringDecoder.GetString(41751))
                sLicenseStatus = StringDecoder.GetString(55714)
                bValidLicense = False
            Else
                If (LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False) Then
                    sLicenseStatus = StringDecoder.GetString(55866)
                    If (LicenseState.HasExtension) Then
                        bValidLicense = True
                    Else
                        bValidLicense = False
                    End If
                Else
                    bValidLicense = True
                End If
            End If
            If (bValidLicense = True) Then
                ' Same output-type gate as ExportToGeoJson: a matching sOutFName is refused even
                ' though the licence passed.
                If (DatasetHandle.IsOfType(sOutFName, StringDecoder.GetString(189))) Then
                    sLicenseStatus = StringDecoder.GetString(55887)  'paid feature
                    bValidLicense = False
                Else
                    bValidLicense = True
                End If
            End If
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            If (bValidLicense = True) Then
                sMsg = StringDecoder.GetString(42845)
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                    pSubName,
                                    True)
                ' The argument order differs from this method's own parameters: bZ and bM come
                ' before bAttributes, and bForce and the reference spatial reference follow. Keep
                ' both signatures in step with this call when changing either.
                pFC = GenerateConverter.ReadGenerate(sInFileName,
                            sOutFName,
                            sGeometryType,
                            bZ,
                            bM,
                            bAttributes,
                            bForce,
                            pReferenceSR)
                ' A non-Nothing handle is the success test. The active layer is disposed first,
                ' then the dataset, and only after that is the transaction entry written.
                If (Not pFC Is Nothing) Then
                    'Clean Up
                    pFC.ActiveLayer.Dispose()
                    pFC.Dataset.Dispose()
                    ' The transaction entry carries the sub name, the output name and CStr(True),
                    ' which is the text "True". The failure path writes "False" in the same slot.
                    GeneralConstants.WriteTransactionLogEntry(pSubName, "", sOutFName, CStr(True), "", "")

                    sMsg = StringDecoder.GetString(55914)
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Successful
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    Generate = 0 '0  'Successful Return
                    Exit Function
                Else
                    ' On failure the transaction log is written before the run log, and there is
                    ' no handle to dispose.
                    GeneralConstants.WriteTransactionLogEntry(pSubName, "", sOutFName, CStr(False), "", "")

                    sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful, but return Error Message
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    Generate = 1 '1  'failure
                    Exit Function
                End If
            Else
                sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful
                bRet = GeneralConstants.WriteToLogFile(sMsg,
                                    "",
                                    False)
                Generate = 1 '1  'Failure
                Exit Function
            End If
        Catch ex As System.Exception
            Dim sMsg As System.String
            Dim bRet As Boolean
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
            Generate = 1 '1 'failure
            Exit Function
        Finally
            ' Only the reference dataset is released here. The generated handle was disposed on
            ' the success path above.
            ReleaseDataset(pReferenceDS)
        End Try
    End Function

    'Ungenerate from File Geodatabase Feature Dataset, Feature Class, or Table
    Public Function Ungenerate(ByVal sInDatasetName As String,
                               ByVal sOutFName As String,
                               ByVal sDelimiter As String,
                               Optional ByVal bAttributes As Boolean = False,
                               Optional ByVal bEnv As Boolean = False,
                               Optional ByVal iPrec As Integer = 8) As Integer
        ' Passes the opened dataset to GenerateConverter.WriteGenerate with sOutFName, after
        ' turning the sDelimiter keyword into the actual separator. A dataset that fails to open
        ' or an unknown keyword returns 1 before the licence is read. After that, the same three
        ' gates as ExportToGeoJson apply.
        Dim pSubName As System.String = StringDecoder.GetString(34839)
        Dim sProcName As String = StringDecoder.GetString(34839)
        Dim sProcInfo As String = StringDecoder.GetString(34860)
        Dim pInDS As DatasetHandle = Nothing
        Try
            Dim sMsg As System.String
            Dim sLicenseStatus As String
            Dim bCheckLicense As Boolean
            Dim bValidLicense As Boolean
            Dim bEnvironment As Boolean
            Dim bOK As Boolean
            sLicenseStatus = String.Empty

            pInDS = DatasetHandle.OpenDataset(sInDatasetName, "")
            If (pInDS Is Nothing) Then
                sMsg = StringDecoder.GetString(14454) & NativeMethods.GetLastErrorMessage()
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   False)
                Ungenerate = 1 '1  'failure
                Exit Function
            End If

            ' The keyword is upper-cased before each comparison. The first branch also accepts the
            ' separator GetString(33104) itself, so a caller may pass either that keyword or the
            ' separator. sDelimiter is reassigned in place, so from here on it holds a separator,
            ' not a keyword.
            If (UCase(sDelimiter) = StringDecoder.GetString(61622) Or sDelimiter = StringDecoder.GetString(33104)) Then
                sDelimiter = StringDecoder.GetString(33104)
            ElseIf (UCase(sDelimiter) = StringDecoder.GetString(61633)) Then
                sDelimiter = StringDecoder.GetString(14043)
            ElseIf (UCase(sDelimiter) = StringDecoder.GetString(61644)) Then
                sDelimiter = StringDecoder.GetString(35417)
            Else
                ' Any other value is rejected with 1 and a log entry. As with the open failure,
                ' the message carries NativeMethods.GetLastErrorMessage().
                sMsg = StringDecoder.GetString(61651) & NativeMethods.GetLastErrorMessage()
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   False)
                Ungenerate = 1 '1  'failure
                Exit Function
            End If

            ' Reached only with an open dataset and a recognised delimiter.
            LicenseChecker.RefreshLicense()
            If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) = 10) = False Then
                bCheckLicense = LicenseChecker.ReportLicenseProblem(StringDecoder.GetString(41751))
                sLicenseStatus = StringDecoder.GetString(55714)
                bValidLicense = False
            Else
                If (LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False) Then
                    sLicenseStatus = StringDecoder.GetString(55866)
                    If (LicenseState.HasExtension) Then
                        bValidLicense = True
                    Else
                        bValidLicense = False
                    End If
                Else
                    bValidLicense = True
                End If
            End If
            If (bValidLicense = True) Then
                If (DatasetHandle.IsOfType(sOutFName, StringDecoder.GetString(189))) Then
                    sLicenseStatus = StringDecoder.GetString(55887)  'paid feature
                    bValidLicense = False
                Else
                    bValidLicense = True
                End If
            End If
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            If (bValidLicense = True) Then
                sMsg = StringDecoder.GetString(42845)
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                    pSubName,
                                    True)
                ' bAttributes, bEnv and iPrec are passed straight through. iPrec defaults to 8 and
                ' is not range-checked in this method.
                bOK = GenerateConverter.WriteGenerate(pInDS, sOutFName, sDelimiter, bAttributes, bEnv, iPrec)
                If (bOK = True) Then
                    sMsg = StringDecoder.GetString(55914)
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Successful
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    Ungenerate = 0 '0  'Successful Return
                    Exit Function
                Else
                    sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful, but return Error Message
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                "",
                                False)
                    Ungenerate = 1 '1  'failure
                    Exit Function
                End If

            Else
                sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful
                bRet = GeneralConstants.WriteToLogFile(sMsg,
                                    "",
                                    False)
                Ungenerate = 1 '1  'Failure
                Exit Function
            End If
        Catch ex As System.Exception
            Dim sMsg As System.String
            Dim bRet As Boolean
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
            Ungenerate = 1 '1 'failure
            Exit Function
        Finally
            ' Releases the input handle on every exit, including the early delimiter and open
            ' failures.
            ReleaseDataset(pInDS)
        End Try
    End Function

    '***************************************************************************************************************************************************

    'Error text for the result of an entry point
    Public Shared Function GetLastError(ByVal sResult As String) As String
        ' The wizards show this after a run that did not return 0. Every entry point logs its failure
        ' text (the failure entry and the licence status, or the exception and GDAL's message) and
        ' then closes with the empty error-message line, so the last other line of the log is the
        ' reason. A result of 0 has no error text; an empty log gives the generic failure text.
        Try
            Dim sLog As String = String.Empty
            Dim sLines() As String
            ' Trim lets " 0 " count as success as well. Any other result text goes on to the log
            ' search.
            If (Trim(sResult) = "0") Then
                GetLastError = String.Empty
                Exit Function
            End If
            ' ETO_ReadLog fills sLog with the log text and returns whether it succeeded. On False
            ' the search is skipped and the GetString(36796) text is returned.
            If (ralleTra.ETLogs.ETO_ReadLog(sLog) = True) Then
                sLines = Split(sLog, vbCrLf)
                ' Walks from the last line to the first. Example: lines holding a start entry, a
                ' failure text, the closing line and a trailing blank get indexes 0 to 3. Index 3
                ' is blank and index 2 is the closing line, so index 1, the failure text, is
                ' returned trimmed.
                For i As Integer = sLines.Length - 1 To 0 Step -1
                    ' Skip blank lines and the closing line written with an empty sub name.
                    If (Trim(sLines(i)).Length > 0 And Trim(sLines(i)) <> Trim(StringDecoder.GetString(55933))) Then
                        GetLastError = Trim(sLines(i))
                        Exit Function
                    End If
                Next
            End If
            ' Reached when the log could not be read or held only blank and closing lines.
            GetLastError = StringDecoder.GetString(36796)
            Exit Function
        Catch ex As System.Exception
            ' Errors while reading the log are returned as text instead of being raised, so
            ' callers get a string back rather than an exception.
            GetLastError = ex.Message & NativeMethods.GetLastErrorMessage()
            Exit Function
        Finally
            'Nothing
        End Try
    End Function

    'Import Features from Google
    Public Function ImportFromGoogle(ByVal sInFile As String,
                                     ByVal sOutWorkspaceName As String) As Integer
        ' Passes the file sInFile and the folder sOutWorkspaceName to XmlCache.ImportKml. Both
        ' paths are checked on disk before the licence is read. The licence rules match
        ' ExportToGeoJson without the output-type gate, and only ImportKml's boolean decides
        ' between 0 and 1.
        Dim pSubName As System.String = StringDecoder.GetString(61698)
        Dim sProcName As String = StringDecoder.GetString(61731)
        Dim sProcInfo As String = StringDecoder.GetString(61472)
        Try
            Dim sMsg As System.String
            Dim sLicenseStatus As String
            Dim bCheckLicense As Boolean
            Dim bValidLicense As Boolean
            Dim bEnvironment As Boolean
            Dim bOK As Boolean
            sLicenseStatus = String.Empty


            ' File.Exists is false for a directory path as well as for a missing file, so either
            ' case returns 1 here.
            If (System.IO.File.Exists(sInFile) = False) Then
                sMsg = StringDecoder.GetString(61768) & NativeMethods.GetLastErrorMessage()
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   False)
                ImportFromGoogle = 1 '1  'failure
                Exit Function
            End If
            ' The workspace must be a folder that already exists. Directory.Exists is false for a
            ' path that names a file.
            If (CBool(System.IO.Directory.Exists(sOutWorkspaceName)) = False) Then
                sMsg = StringDecoder.GetString(61829) & NativeMethods.GetLastErrorMessage()
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   False)
                ImportFromGoogle = 1 '1  'failure
                Exit Function
            End If

            LicenseChecker.RefreshLicense()
            If ((2 * LookupTables.CountBuffer(5) + LookupTables.CountBuffer(2) + LookupTables.CountBuffer(9)) = 10) = False Then
                bCheckLicense = LicenseChecker.ReportLicenseProblem(StringDecoder.GetString(41751))
                sLicenseStatus = StringDecoder.GetString(55714)
                bValidLicense = False
            Else
                If (LicenseState.IsFullLicense(LicenseState.GetLicenseLevel()) = False) Then
                    ' The status is set for any level that is not full, even when the extension
                    ' lets the run continue. An ImportKml failure after an extension pass
                    ' therefore logs it.
                    sLicenseStatus = StringDecoder.GetString(55866)
                    If (LicenseState.HasExtension) Then
                        bValidLicense = True
                    Else
                        bValidLicense = False
                    End If
                Else
                    bValidLicense = True
                End If
            End If
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            bEnvironment = EnvironmentSetup.InitializeEnvironment()
            If (bValidLicense = True) Then
                sMsg = StringDecoder.GetString(42845)
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)

                ' Only the two checked paths reach ImportKml. Its boolean decides 0 or 1, and an
                ' exception inside it is logged by the Catch block below.
                bOK = XmlCache.ImportKml(sInFile, sOutWorkspaceName)
                If (bOK = True) Then
                    sMsg = StringDecoder.GetString(55914)
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   pSubName,
                                   True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Successful
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   "",
                                   False)
                    ImportFromGoogle = 0 '0  'Successful Return
                    Exit Function
                Else
                    sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   pSubName,
                                   True)
                    sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful, but return Error Message
                    bRet = GeneralConstants.WriteToLogFile(sMsg,
                                   "",
                                   False)
                    ImportFromGoogle = 1 '1  'failure
                    Exit Function
                End If
            Else
                sMsg = StringDecoder.GetString(36796) & sLicenseStatus
                Dim bRet As Boolean = GeneralConstants.WriteToLogFile(sMsg,
                                                   pSubName,
                                                   True)
                sMsg = StringDecoder.GetString(55933)    'Leave Error Message Empty when Unsuccessful
                bRet = GeneralConstants.WriteToLogFile(sMsg,
                                    "",
                                    False)
                ImportFromGoogle = 1 '1  'Failure
                Exit Function
            End If
        Catch ex As System.Exception
            Dim sMsg As System.String
            Dim bRet As Boolean
            sMsg = ex.Message & NativeMethods.GetLastErrorMessage()
            bRet = GeneralConstants.WriteToLogFile(sMsg,
                                pSubName,
                                True)
            ImportFromGoogle = 1 '1 'failure
            Exit Function
        Finally
            'Nothing
        End Try
    End Function

End Class
End Namespace
