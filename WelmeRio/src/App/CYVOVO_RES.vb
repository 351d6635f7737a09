Namespace Global.App
    ''' <summary>
    ''' The engine's entry points' return codes as ImportMapInfoWizard tests them: 0 when the output
    ''' was written (every other outcome returns 1).
    ''' </summary>
    Friend Enum CYVOVO_RES
        OK = 0
    End Enum
End Namespace
