Imports WelmeRio

Namespace Global.App
    ''' <summary>
    ''' Program-wide values: the user settings (My.Settings) and the separator between a container
    ''' (file geodatabase, GeoPackage, folder) and a layer in it, as the hosts send it
    ''' (...\city.gdb\Wells) and the engine splits it.
    ''' </summary>
    Friend Module AppGlobals
        Friend Const LayerSign As String = "\"

        Friend ReadOnly Property Settings As Global.WelmeRio.My.MySettings
            Get
                Return Global.WelmeRio.My.Settings
            End Get
        End Property
    End Module
End Namespace
