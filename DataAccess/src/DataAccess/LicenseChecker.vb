Namespace DataAccess
''' <summary>
''' The licence calls each gated entry point makes: a refresh before the tier is read, and a report
''' when the integrity check fails. There is no licence server; the report always refuses.
''' </summary>
Friend Module LicenseChecker

    ''' <summary>
    ''' Reloads the licence state. No key is ever stored, so the state stays unregistered.
    ''' </summary>
    Friend Sub RefreshLicense()
    End Sub

    ''' <summary>
    ''' Logs the refused feature and answers False.
    ''' </summary>
    Friend Function ReportLicenseProblem(ByVal sFeature As String) As Boolean
        GeneralConstants.WriteToLogFile("License check failed: " & sFeature, "LicenseChecker", False)
        Return False
    End Function

End Module
End Namespace
