Imports WelmeRio
Namespace Global.App
Partial Class EnvironmentCheckForm

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor; the handlers are wired
    ''' here by AddHandler rather than with Handles clauses.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        ' Controls exist only after InitializeComponent, so handlers are attached afterwards.
        AddHandler Load, AddressOf EnvironmentCheckForm_Load
        AddHandler cmdClose.Click, AddressOf cmdClose_Click
        AddHandler cmdUser.Click, AddressOf cmdUser_Click
        AddHandler cmdCurLoc.Click, AddressOf cmdCurLoc_Click
        AddHandler cmdMachine.Click, AddressOf cmdMachine_Click
    End Sub

    'The key and value the add-ins read to find the program (HKLM first, HKCU when HKLM has no key)
    Private Const InstallKey As String = "SOFTWARE\MiviLin\VelriVan"
    Private Const InstallValue As String = "InstallPath"
    ''' <summary>
    ''' Text for the four checks this form does not run: the VC runtime and the three ArcGIS labels.
    ''' </summary>
    Private Const NotHere As String = "not checked on this system"

    Private Sub EnvironmentCheckForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' Is64BitProcess reports the bitness of this process, not of Windows, so a 32-bit build on
        ' 64-bit Windows shows "(32-bit)".
        labWin.Text = Environment.OSVersion.VersionString & If(Environment.Is64BitProcess, " (64-bit)", " (32-bit)")
        ' Type.GetType returns Nothing when no type of that name is loaded, which sends the
        ' Microsoft runtime down the first branch.
        Dim monoRuntime As Type = Type.GetType("Mono.Runtime")
        If monoRuntime Is Nothing Then
            ' Environment.Version is the CLR version, so every 4.x framework shows as 4.0.30319.x
            ' rather than its own release number.
            labNet.Text = ".NET Framework " & Environment.Version.ToString()
        Else
            ' GetDisplayName is non-public and static, so it is reached by reflection with
            ' NonPublic Or Static and invoked with no instance and no arguments.
            labNet.Text = "Mono " & CStr(monoRuntime.GetMethod("GetDisplayName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing))
        End If
        labVCP.Text = NotHere
        labAGDesktop.Text = NotHere
        labAGPro2.Text = NotHere
        labAGPro3.Text = NotHere
        ' Shows the assembly version of the library that defines this type, not a file or product
        ' version.
        labCore.Text = GetType(AlneRix.CYVOVOOutRun).Assembly.GetName().Version.ToString()
        labGdal.Text = OSGeo.GDAL.Gdal.VersionInfo("--version")
        labGdalNet.Text = GetType(OSGeo.OGR.Ogr).Assembly.GetName().Name & " " & GetType(OSGeo.OGR.Ogr).Assembly.GetName().Version.ToString()
        ' Drivers must be registered before the count and the DriverState lookups below, because
        ' GetDriverByName only finds drivers that are registered.
        OSGeo.OGR.Ogr.RegisterAll()
        labGdalPlugins.Text = OSGeo.OGR.Ogr.GetDriverCount() & " registered"
        labFileGDBAPI.Text = DriverState("FileGDB")
        labOpenFileGDB.Text = DriverState("OpenFileGDB")
        labDriverShape.Text = DriverState("ESRI Shapefile")
        labRunFrom.Text = Application.StartupPath
        ' Puts each PATH entry on its own line by swapping the platform separator for CRLF; for
        ' example "C:\a;C:\b" becomes two lines.
        txtPath.Text = Environment.GetEnvironmentVariable("PATH").Replace(IO.Path.PathSeparator, vbCrLf)
        ' The two-argument If falls back to the text when GDAL returns Nothing, meaning the option
        ' is not set.
        txtDriverPath.Text = If(OSGeo.GDAL.Gdal.GetConfigOption("GDAL_DRIVER_PATH", Nothing), "(GDAL's default)")
        txtDataPath.Text = If(OSGeo.GDAL.Gdal.GetConfigOption("GDAL_DATA", Nothing), "(GDAL's default)")
        ShowInstallPaths()
    End Sub

    Private Function DriverState(ByVal driverName As String) As String
        ' Called only after RegisterAll in the Load handler, so "missing" means this GDAL build
        ' has no such driver.
        Return If(OSGeo.OGR.Ogr.GetDriverByName(driverName) Is Nothing, "missing", "available")
    End Function

    'InstallPath of a hive, Nothing when the hive has no key
    Private Function ReadInstallPath(ByVal hive As Microsoft.Win32.RegistryHive) As String
        ' The 64-bit view is opened explicitly so a 32-bit process is not redirected to
        ' WOW6432Node. OpenSubKey gives Nothing when the key is absent.
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(hive, Microsoft.Win32.RegistryView.Registry64).OpenSubKey(InstallKey)
            If key Is Nothing Then Return Nothing
            ' A key without the value yields "", not Nothing, so that hive still counts as having
            ' a key.
            Return CStr(key.GetValue(InstallValue, ""))
        End Using
    End Function

    Private Sub ShowInstallPaths()
        Dim user As String = ReadInstallPath(Microsoft.Win32.RegistryHive.CurrentUser)
        Dim machine As String = ReadInstallPath(Microsoft.Win32.RegistryHive.LocalMachine)
        labUser.Text = "This user (HKCU): " & If(user, "(none)")
        labMachine.Text = "All users (HKLM): " & If(machine, "(none)")
        ' HKLM wins whenever its key exists, even with an empty value. For example, HKLM holding
        ' "" and HKCU holding this folder still gives "do not find".
        Dim read As String = If(machine IsNot Nothing, machine, user)
        ' The comparison is ordinal and ignores case, so "C:\App" matches "c:\app". "C:\App\" does
        ' not match, because of the trailing separator.
        If String.Equals(read, Application.StartupPath, StringComparison.OrdinalIgnoreCase) Then
            labRun.Text = "The add-ins start the program from this folder."
        Else
            labRun.Text = "The add-ins do not find the program in this folder."
        End If
    End Sub

    'writes the program folder as InstallPath of the hive
    Private Sub WriteInstallPath(ByVal hive As Microsoft.Win32.RegistryHive)
        Try
            ' CreateSubKey opens the key or creates it. Writing under HKLM usually needs
            ' administrator rights, and the resulting exception is shown below instead of
            ' propagating.
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(hive, Microsoft.Win32.RegistryView.Registry64).CreateSubKey(InstallKey)
                key.SetValue(InstallValue, Application.StartupPath)
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' The labels are refreshed whether or not the write succeeded.
        ShowInstallPaths()
    End Sub

    Private Sub cmdUser_Click(ByVal sender As Object, ByVal e As EventArgs)
        WriteInstallPath(Microsoft.Win32.RegistryHive.CurrentUser)
    End Sub

    Private Sub cmdMachine_Click(ByVal sender As Object, ByVal e As EventArgs)
        WriteInstallPath(Microsoft.Win32.RegistryHive.LocalMachine)
    End Sub

    Private Sub cmdCurLoc_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Writes to the same hive that ShowInstallPaths treats as read, so after a successful
        ' write the status line reports this folder.
        If ReadInstallPath(Microsoft.Win32.RegistryHive.LocalMachine) IsNot Nothing Then
            WriteInstallPath(Microsoft.Win32.RegistryHive.LocalMachine)
        Else
            WriteInstallPath(Microsoft.Win32.RegistryHive.CurrentUser)
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

End Class
End Namespace
