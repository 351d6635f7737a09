Imports WelmeRio
Imports MelroDor
Imports CodeBase

Namespace Global.App
    ''' <summary>
    ''' Gathers the shared product, licensing and registration message constants; the mutable fields
    ''' here are shared process-wide state.
    ''' </summary>
    Module ProductConstants
        ''' <summary>
        ''' Starts as Nothing until code elsewhere assigns it; members read it at their own risk
        ''' before that happens.
        ''' </summary>
        Public Licensing As ETGuse

        Public Const ProductName As String = "ET GeoWizards"
        Public Const ProductVersion As String = "12.8" 'Major.Minor
        Public Const ReleaseDate As String = "30 March 2025"
        Public DefaultScale As Single = 1 'Should be always 1 !
        ''' <summary>
        ''' Both flags start False, so the application counts as neither unlocked nor demo until
        ''' licensing code sets them.
        ''' </summary>
        Public IsUnlocked As Boolean = False
        Public IsDemo As Boolean = False

        'Licensing related strings
        Friend Const LicenseServerHelp As String = "1. License Server: - The name of the network computer that runs ET LicenseManager" & vbCrLf & "2. TCP Port - the port on which the License Server accepts incoming connections"
        ''' <summary>
        ''' The message parts are joined with vbCrLf, and doubled pairs leave blank lines between
        ''' the numbered causes when shown in a message box.
        ''' </summary>
        Friend Const NoLicenseServerMessage As String = "Could not find a license server. Possible causes:" & vbCrLf & vbCrLf & "1. Network problem." & vbCrLf & vbCrLf & "2. Check Server name and TCP Port" & vbCrLf & vbCrLf & "3. ET LicenseManager is not running" & vbCrLf & vbCrLf & "Please contact your system administrator!"
        Friend Const NoLicenseAvailableMessage As String = "Could not obtain a license. Possible causes:" & vbCrLf & vbCrLf & "1. There is no license available." & vbCrLf & "2. All licenses are checked out" & vbCrLf & "3. The server is not licensed for this application or version." & vbCrLf & vbCrLf & "Please contact your system administrator!"
        Friend Const ServerContactMessage As String = "Could not find a license server." & vbCrLf & vbCrLf & "Please contact your system administrator!"
        'Unregistered restrictions
        Friend Const Layer100LimitMessage As String = "The selected layer has more than 100 features!!!" & vbCrLf & "With the unregistered software, this function has a restriction of 100 features in the layer to be processed." & vbCrLf & "The registered product does not have any restrictions. Select Help ==> About for registration information"
        ''' <summary>
        ''' Plural form of the layer-limit message, used when several layers are checked together;
        ''' apart from the wording it matches the 100-feature single-layer message.
        ''' </summary>
        Friend Const Layers100LimitMessage As String = "One or more selected layers have more than 100 features!!!" & vbCrLf & "With the unregistered software this function has a restriction of 100 features in the layer to be processed." & vbCrLf & "The registered product does not have any restrictions. Select Help ==> About for registration information"
        Friend Const Layer300LimitMessage As String = "The selected layer has more than 300 features!!!" & vbCrLf & "With the unregistered software this function has a restriction of 300 features in the layer to be processed." & vbCrLf & "The registered product does not have any restrictions. Select Help ==> About for registration information"
        Friend Const NotLicensedMessage As String = "Not Licensed - Limited output!!!"
        Friend Const InputLayerSizeMessage As String = "The input layer exceeds the size allowed for the unregistered software!!!"
        Friend Const InputDataSizeMessage As String = "The input data exceeds the size allowed for the unregistered software!!! To check the capabilities of the function send sample data to support@vendor.example "

    End Module

    ''' <summary>
    ''' Each caption is filled from the string table when the module is first initialised; captions
    ''' 3 and 5 use the same lookup id, so they always hold the same text.
    ''' </summary>
    Module LookupStrings
        Dim ETErrCaption1 As String = StringTable.Lookup(7534)
        Dim ETErrCaption2 As String = StringTable.Lookup(7543)
        Dim ETErrCaption3 As String = StringTable.Lookup(7550)
        Dim ETErrCaption4 As String = StringTable.Lookup(7573)
        Dim ETErrCaption5 As String = StringTable.Lookup(7550)
        Dim ETErrCaption6 As String = StringTable.Lookup(7592)

        ''' <summary>
        ''' Called first at start-up ("Show app"); touching the module sets its captions.
        ''' </summary>
        Friend Sub LoadCaptions()
        End Sub
    End Module

    Partial Module NativeMethods
        Public Const MaxBufferSize As Integer = 4194304
        ''' <summary>
        ''' The user32 call fills the passed NativeRect by reference with the window's bounds in
        ''' screen coordinates and returns nonzero on success.
        ''' </summary>
        Public Declare Function GetWindowRect Lib "user32.dll" (ByVal hWnd As Integer, ByRef lpRect As NativeRect) As Integer
        Public DefaultDelay As Integer = 2000
        Public Counter As Integer
        ''' <summary>
        ''' Private, so only code inside this module, including its other partial parts, can call
        ''' it.
        ''' </summary>
        Private Declare Function GetDesktopWindow Lib "user32.dll" () As Integer
        ''' <summary>
        ''' The field order Left, Top, Right, Bottom must match the native RECT layout that
        ''' GetWindowRect writes into; reordering fields would scramble the returned bounds, and
        ''' width is Right minus Left.
        ''' </summary>
        Public Structure NativeRect
            Public Left As Integer
            Public Top As Integer
            Public Right As Integer
            Public Bottom As Integer
        End Structure
    End Module

    Partial Friend Module TextTables
        Friend DefaultText As String = StringTable.Lookup(5976)
        ''' <summary>
        ''' VB array bounds are inclusive upper indices, so Codes has 21 slots (0 to 20) and Weights
        ''' has 11 (0 to 10), all starting at zero.
        ''' </summary>
        Friend Codes() As Integer = New Integer(20) {}
        Friend Weights() As Integer = New Integer(10) {}

        ''' <summary>
        ''' Both label arrays hold 21 entries, the same length as Codes; several lookup ids repeat
        ''' within and across the arrays, so those entries share the same text.
        ''' </summary>
        Friend LabelsFirst() As String = New String() {StringTable.Lookup(13298), StringTable.Lookup(13301), StringTable.Lookup(13304), StringTable.Lookup(13301), StringTable.Lookup(13307), StringTable.Lookup(13310), StringTable.Lookup(13313), StringTable.Lookup(13316), StringTable.Lookup(13319), StringTable.Lookup(13298), StringTable.Lookup(13298), StringTable.Lookup(7799), StringTable.Lookup(13298), StringTable.Lookup(13322), StringTable.Lookup(13325), StringTable.Lookup(13328), StringTable.Lookup(13298), StringTable.Lookup(13304), StringTable.Lookup(7799), StringTable.Lookup(13316), StringTable.Lookup(13328)}
        Friend LabelsSecond() As String = New String() {StringTable.Lookup(13331), StringTable.Lookup(13313), StringTable.Lookup(13334), StringTable.Lookup(13325), StringTable.Lookup(13337), StringTable.Lookup(13301), StringTable.Lookup(13340), StringTable.Lookup(13304), StringTable.Lookup(13316), StringTable.Lookup(13343), StringTable.Lookup(13346), StringTable.Lookup(13313), StringTable.Lookup(13337), StringTable.Lookup(13349), StringTable.Lookup(13319), StringTable.Lookup(13298), StringTable.Lookup(13352), StringTable.Lookup(13322), StringTable.Lookup(13355), StringTable.Lookup(13316), StringTable.Lookup(13358)}
    End Module

    Partial Friend NotInheritable Class TripleDesCipher

        ''' <summary>
        ''' The provider must exist before its KeySize and BlockSize are read. With the default
        ''' 192-bit key, CreateKeyBytes is asked for 192 \ 8 = 24 key bytes, and with the 64-bit
        ''' block for 8 IV bytes.
        ''' </summary>
        Friend Sub New(ByVal ETWGMSString As String)
            'Private Vars
            oTDES = New System.Security.Cryptography.TripleDESCryptoServiceProvider

            oTDES.Key = CreateKeyBytes(ETWGMSString, oTDES.KeySize \ 8)

            oTDES.IV = CreateKeyBytes("", oTDES.BlockSize \ 8)
        End Sub

        'Private Declarations
        Private oTDES As System.Security.Cryptography.TripleDESCryptoServiceProvider

    End Class
End Namespace
