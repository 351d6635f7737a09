Imports System.IO
Imports System.Threading
Imports ArcGIS.Desktop.Core
Imports ArcGIS.Desktop.Mapping
Imports Microsoft.Win32
Imports Xunit

' The tests share the host's current project, active view and the InstallPath registry value.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class VelriVanTests
    ' A point shapefile, a polyline feature class in a file geodatabase, a multipoint "output", and a program
    ' (a script named WelmeRio.exe) that writes the argument it gets to args.txt.
    Private Shared ReadOnly Dir As String = MakeData()
    Private Shared ReadOnly Towns As String = Path.Combine(Dir, "towns.shp")
    Private Shared ReadOnly Roads As String = Path.Combine(Dir, "data.gdb", "roads")

    ''' <summary>
    ''' Starts from an empty folder on each run; each spec is "target|ogr2ogr options|geometry
    ''' type|coordinates", written as a one-feature GeoJSON file that ogr2ogr converts into the
    ''' target.
    ''' </summary>
    Private Shared Function MakeData() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "VelriVanTests")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
        For Each l In {"towns.shp|-f ""ESRI Shapefile""|Point|[1,2]", "data.gdb|-f OpenFileGDB -nln roads|LineString|[[1,2],[3,4]]",
                       "out.shp|-f ""ESRI Shapefile""|MultiPoint|[[1,2],[3,4]]"}
            Dim p = l.Split("|"c)
            File.WriteAllText(Path.Combine(folder, "in.json"), "{""type"":""Feature"",""properties"":{},""geometry"":{""type"":""" & p(2) & """,""coordinates"":" & p(3) & "}}")
            Process.Start(New ProcessStartInfo("ogr2ogr", p(1) & " " & Path.Combine(folder, p(0)) & " " & Path.Combine(folder, "in.json")) With {.UseShellExecute = False}).WaitForExit()
        Next
        Dim exe = Path.Combine(folder, "WelmeRio.exe")
        ' The script writes its arguments to a file named a, then renames it to args.txt, so
        ' args.txt only appears once it is complete, which the polling below relies on.
        File.WriteAllText(exe, "#!/bin/sh" & vbLf & "printf %s ""$*"" > """ & folder & "/a"" && mv """ & folder & "/a"" """ & folder & "/args.txt""" & vbLf)
        ' Marked executable so it can be started directly despite its .exe name.
        Process.Start("chmod", "+x " & exe).WaitForExit()
        Return folder
    End Function

    <Theory, InlineData(3), InlineData(2)>
    Public Sub RunStartsTheProgramWithTheFeatureLayersOfEveryMap(pro As Integer)
        Dim a As New Map("A"), b As New Map("B")
        ' Roads is added after towns and lies above it, so it is index 0 in map A.
        LayerFactory.Instance.CreateLayer(New Uri(Towns), a)
        LayerFactory.Instance.CreateLayer(New Uri(Roads), a)
        LayerFactory.Instance.CreateLayer(New Uri(Towns), b)
        Project.Current = New Project(New MapProjectItem(a), New MapProjectItem(b))
        Dim argsFile = Path.Combine(Dir, "args.txt")
        ' Removing the last run's file lets the wait below see only this call's output.
        File.Delete(argsFile)
        Using key = Registry.CurrentUser.CreateSubKey("SOFTWARE\MiviLin\VelriVan")
            Dim old = key.GetValue("InstallPath")
            ' The add-in finds the program through InstallPath, so it is pointed at the folder,
            ' then restored, or removed if it was absent, even when the call fails.
            key.SetValue("InstallPath", Dir)
            Try
                If pro = 3 Then VelriVanForPro3.EGWFunc.ET_GetAllLayersInProject() Else VelriVanForPro2.EGWFunc.ET_GetAllLayersInProject()
                ' The program is started without waiting for it, so the test polls for its output
                ' for up to 10 seconds.
                Assert.True(SpinWait.SpinUntil(Function() File.Exists(argsFile), 10000), "the program was not started")
            Finally
                If old Is Nothing Then key.DeleteValue("InstallPath") Else key.SetValue("InstallPath", old)
            End Try
        End Using
        ' name|index in its map|kind|geometry|path, maps joined with "*"; the index restarts in each map.
        Assert.Equal("roads|0|FileGDB|Polyline|" & Roads & "*towns|1|Shapefile|Point|" & Towns & "*towns|0|Shapefile|Point|" & Towns,
                     File.ReadAllText(argsFile))
    End Sub

    <Theory, InlineData(3), InlineData(2)>
    Public Sub AddLayerToCurrentMapAddsTheChosenOutputOnTop(pro As Integer)
        Dim map As New Map("A")
        LayerFactory.Instance.CreateLayer(New Uri(Towns), map)
        MapView.Active = New MapView(map)
        Dim output = Path.Combine(Dir, "out.shp")
        If pro = 3 Then VelriVanForPro3.EGWFunc.ET_AddLayerToCurrentMap(output) Else VelriVanForPro2.EGWFunc.ET_AddLayerToCurrentMap(output)
        ' The layer is added asynchronously; the wait ends when the map holds both layers, and the
        ' new output sits on top, listed first.
        Assert.True(SpinWait.SpinUntil(Function() map.Layers.Count = 2, 10000), "no layer was added")
        Assert.Equal({"out", "towns"}, map.Layers.Select(Function(l) l.Name))
    End Sub
End Class
