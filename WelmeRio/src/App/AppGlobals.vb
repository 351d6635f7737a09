Imports WelmeRio

Namespace Global.App
    ''' <summary>
    ''' Program-wide values: the user settings (My.Settings) and the separator between a container
    ''' (file geodatabase, GeoPackage, folder) and a layer in it, as the hosts send it
    ''' (...\city.gdb\Wells) and the engine splits it.
    ''' </summary>
    Friend Module AppGlobals
        Friend Const LayerSign As String = "\"

        ' Reverse geocoding's address kinds as ReverseGeocoding compares them: two range fields
        ' (entry 34267), four range fields (entry 64323), none (entry 16796).
        Friend ReadOnly RGOption1 As String = StringTable.Lookup(34267)
        Friend ReadOnly RGOption2 As String = StringTable.Lookup(64323)
        Friend ReadOnly RGOption3 As String = StringTable.Lookup(16796)

        Friend ReadOnly Property Settings As Global.WelmeRio.My.MySettings
            Get
                Return Global.WelmeRio.My.Settings
            End Get
        End Property
    End Module
End Namespace
