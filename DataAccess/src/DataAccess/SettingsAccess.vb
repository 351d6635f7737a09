Namespace DataAccess
''' <summary>
''' The engine's user settings, kept in the settings file of ralleTra's ETLogs.
''' </summary>
Friend NotInheritable Class SettingsAccess

    ''' <summary>
    ''' Loaded once, on first read of Settings, and shared by every caller; changes made to this
    ''' object are kept in memory only until Save is called.
    ''' </summary>
    Private Shared _settings As EngineSettings

    Friend Shared ReadOnly Property Settings As EngineSettings
        Get
            If _settings Is Nothing Then _settings = EngineSettings.Load()
            Return _settings
        End Get
    End Property

End Class

Friend Class EngineSettings
    Friend curvesDensificationTolerance As Double = 2
    Friend useProgress As Boolean = False
    Friend useMemory As Boolean = False
    Friend runInDebug As Boolean = False
    Friend closeMain As Boolean = False

    Friend Shared Function Load() As EngineSettings
        Dim s As New EngineSettings()
        ' A missing or unreadable value makes TryParse leave 0, which the next line turns into 2;
        ' "0.5" is kept, "abc" becomes 2.
        Double.TryParse(ralleTra.ETLogs.ET_ReadSetting("CurvesDensificationTolerance"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, s.curvesDensificationTolerance)
        If s.curvesDensificationTolerance = 0 Then s.curvesDensificationTolerance = 2
        ' A failed parse leaves False, the field's default; the "True"/"False" text that Save
        ' writes parses back.
        Boolean.TryParse(ralleTra.ETLogs.ET_ReadSetting("UseProgress"), s.useProgress)
        Boolean.TryParse(ralleTra.ETLogs.ET_ReadSetting("UseMemory"), s.useMemory)
        Boolean.TryParse(ralleTra.ETLogs.ET_ReadSetting("RunInDebug"), s.runInDebug)
        Boolean.TryParse(ralleTra.ETLogs.ET_ReadSetting("CloseMain"), s.closeMain)
        Return s
    End Function

    ''' <summary>
    ''' Writes the settings; throws IOException when the settings file cannot be written.
    ''' </summary>
    Friend Sub Save()
        ' And, not AndAlso, so every setting is written even after an earlier write fails; ok is
        ' False if any write failed.
        Dim ok As Boolean = ralleTra.ETLogs.ET_WriteSetting("CurvesDensificationTolerance", curvesDensificationTolerance.ToString(Globalization.CultureInfo.InvariantCulture)) _
            And ralleTra.ETLogs.ET_WriteSetting("UseProgress", useProgress.ToString()) _
            And ralleTra.ETLogs.ET_WriteSetting("UseMemory", useMemory.ToString()) _
            And ralleTra.ETLogs.ET_WriteSetting("RunInDebug", runInDebug.ToString()) _
            And ralleTra.ETLogs.ET_WriteSetting("CloseMain", closeMain.ToString())
        ' Thrown only after all five writes have been tried, so some settings may already be
        ' saved.
        If Not ok Then Throw New IO.IOException("The settings could not be saved.")
    End Sub
End Class
End Namespace
