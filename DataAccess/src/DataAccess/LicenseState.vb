Namespace DataAccess
''' <summary>
''' Licence state of this install. No key has been applied and none can be: the level stays 0, so
''' the full tier is never reached, and the extension is on only after a constructor call whose
''' source matches the stored code (there is none).
''' </summary>
Friend Module LicenseState

    Private Const FullLicenseLevel As Integer = 1

    Friend Property HasExtension As Boolean = False

    ''' <summary>
    ''' Level of the applied licence key; 0 without a key.
    ''' </summary>
    Friend Function GetLicenseLevel() As Integer
        Return 0
    End Function

    Friend Function IsFullLicense(ByVal level As Integer) As Boolean
        Return level >= FullLicenseLevel
    End Function

    ''' <summary>
    ''' There is no validator for a key, so every key is rejected with the "InvalidKey" code.
    ''' </summary>
    Friend Function ApplyLicenseKey(ByVal keyText As String, ByRef resultCode As String) As Boolean
        resultCode = "InvalidKey"
        Return False
    End Function

    ''' <summary>
    ''' Without an applied licence there is nothing to release.
    ''' </summary>
    Friend Function Release() As Boolean
        Return False
    End Function

End Module
End Namespace
