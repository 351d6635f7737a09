Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports Microsoft.Win32
Imports Xunit

' The tests share the host's application hook, the InstallPath registry value and the user's history file.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class CYVOVODesktopTests
    ' A point shapefile (also in a folder whose name holds a double quote), a polyline feature class in a file
    ' geodatabase, a multipoint "output", and a program (a script named WelmeRio.exe) that writes its arguments to args.txt.
    Private Shared ReadOnly Dir As String = MakeData()
    Private Shared ReadOnly ArgsFile As String = Path.Combine(Dir, "args.txt")
    Private Shared ReadOnly History As String = Path.Combine(Path.GetTempPath(), "ET_Temp", "CYVOVO_History.xml")

    Private Shared Function MakeData() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "CYVOVODesktopTests")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(Path.Combine(folder, "q""x"))
        For Each l In {"towns.shp|-f ""ESRI Shapefile""|Point|[1,2]", "q""x/towns.shp|-f ""ESRI Shapefile""|Point|[1,2]",
                       "data.gdb|-f OpenFileGDB -nln roads|LineString|[[1,2],[3,4]]", "out.shp|-f ""ESRI Shapefile""|MultiPoint|[[1,2],[3,4]]"}
            Dim p = l.Split("|"c)
            File.WriteAllText(Path.Combine(folder, "in.json"), "{""type"":""Feature"",""properties"":{},""geometry"":{""type"":""" & p(2) & """,""coordinates"":" & p(3) & "}}")
            Dim psi As New ProcessStartInfo("ogr2ogr") With {.UseShellExecute = False}
            psi.Arguments = p(1) & " """ & Path.Combine(folder, p(0)).Replace("""", "\""") & """ " & Path.Combine(folder, "in.json")
            Process.Start(psi).WaitForExit()
        Next
        Dim exe = Path.Combine(folder, "WelmeRio.exe")
        File.WriteAllText(exe, "#!/bin/sh" & vbLf & "printf %s ""$*"" > """ & folder & "/a"" && mv """ & folder & "/a"" """ & folder & "/args.txt""" & vbLf)
        Process.Start("chmod", "+x " & exe).WaitForExit()
        Return folder
    End Function

    ' A focus map holding the layers, top first, in the application the host hands to the add-in.
    Private Shared Function OpenMap(ParamArray layers As ILayer()) As Map
        Dim map As New Map()
        For Each l In layers.Reverse()
            map.AddLayer(l)
        Next
        ESRI.ArcGIS.Desktop.AddIns.AddIn.Hook = New ESRI.ArcGIS.Framework.Application(New ESRI.ArcGIS.ArcMapUI.MxDocument(map))
        Return map
    End Function

    Private Shared Function Layer(name As String, folderOrGdb As String, dataset As String) As FeatureLayer
        Dim factory As IWorkspaceFactory
        If folderOrGdb.EndsWith(".gdb") Then factory = New ESRI.ArcGIS.DataSourcesGDB.FileGDBWorkspaceFactory() Else factory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory()
        Return New FeatureLayer With {.Name = name, .FeatureClass = CType(factory.OpenFromFile(folderOrGdb, 0), IFeatureWorkspace).OpenFeatureClass(dataset)}
    End Function

    ' Clicks the button as the host does; a timer plays the user: it picks the history's first output and adds
    ' it, or closes a message box and returns its text.
    Private Shared Function Click(button As ESRI.ArcGIS.Desktop.AddIns.Button) As String
        Dim shown As String = Nothing
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    Dim tree = f.Controls.Find("tvHistory", True)
                    If tree.Length = 1 Then
                        Dim tv = CType(tree(0), TreeView)
                        tv.SelectedNode = tv.Nodes(0).LastNode
                        CType(f.Controls.Find("bAddToMap", True)(0), Windows.Forms.Button).PerformClick()
                    Else
                        shown = String.Join("|", f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                                            Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) x.GetValue(f)))
                        f.Close()
                    End If
                Next
            End Sub
        t.Start()
        Try
            GetType(ESRI.ArcGIS.Desktop.AddIns.Button).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(button, Nothing)
        Finally
            t.Dispose()
        End Try
        Return shown
    End Function

    ' Clicks Run with InstallPath naming the test program's folder and returns the argument the program got.
    Private Shared Function Run() As String
        File.Delete(ArgsFile)
        Using key = Registry.CurrentUser.CreateSubKey("SOFTWARE\MiviLin\VelriVan")
            Dim old = key.GetValue("InstallPath")
            key.SetValue("InstallPath", Dir)
            Try
                Assert.Null(Click(New CYVOVODesktop.RunCYVOVOButton()))
                Assert.True(SpinWait.SpinUntil(Function() File.Exists(ArgsFile), 10000), "the program was not started")
            Finally
                If old Is Nothing Then key.DeleteValue("InstallPath") Else key.SetValue("InstallPath", old)
            End Try
        End Using
        Return File.ReadAllText(ArgsFile)
    End Function

    <Fact>
    Public Sub RunStartsTheProgramWithTheFocusMapsFeatureLayers()
        ' name (non-word characters as "_")|index in the map (a layer without data is skipped but counted)|kind|geometry|path
        OpenMap(Layer("Main towns (2)", Dir, "towns.shp"), New FeatureLayer With {.Name = "lost"}, Layer("Roads", Path.Combine(Dir, "data.gdb"), "roads"))
        Assert.Equal("Main_towns__2_|0|Shapefile|Point|" & Path.Combine(Dir, "towns.shp") & "*Roads|2|FileGDB|Polyline|" & Path.Combine(Dir, "data.gdb", "roads"), Run())
    End Sub

    <Fact>
    Public Sub WhenTheStartFailsRunStartsTheProgramWithTheFirst25Layers()
        ' The 26th layer's path holds a double quote, which leaves the quoted full list unbalanced: that start fails.
        Dim layers = Enumerable.Range(0, 25).Select(Function(i) CType(Layer("t" & i, Dir, "towns.shp"), ILayer)).ToList()
        layers.Add(Layer("q", Path.Combine(Dir, "q""x"), "towns.shp"))
        OpenMap(layers.ToArray())
        Assert.Equal(String.Join("*", Enumerable.Range(0, 25).Select(Function(i) "t" & i & "|" & i & "|Shapefile|Point|" & Path.Combine(Dir, "towns.shp"))), Run())
    End Sub

    <Fact>
    Public Sub ResultsAddsTheChosenOutputToTheFocusMapOrSaysThereIsNoHistory()
        Dim map = OpenMap(Layer("Towns", Dir, "towns.shp"))
        Dim saved = History & ".saved"
        If File.Exists(History) Then File.Move(History, saved)
        Try
            Assert.Contains("Cannot find file: " & History, Click(New CYVOVODesktop.CYVOVO12Results()))

            Directory.CreateDirectory(Path.GetDirectoryName(History))
            File.WriteAllText(History, "<root><Buffer Input=""" & Path.Combine(Dir, "towns.shp") & """ Input2="""" Output=""" & Path.Combine(Dir, "out.shp") &
                                       """ Success=""True"" Parameters="""" /></root>")
            Assert.Null(Click(New CYVOVODesktop.CYVOVO12Results()))
            Assert.Equal({"out", "Towns"}, map.AllLayers.Select(Function(l) l.Name))

            ' A geodatabase output as the program names it: container\layer.
            File.WriteAllText(History, File.ReadAllText(History).Replace(Path.Combine(Dir, "out.shp"), Path.Combine(Dir, "data.gdb") & "\roads"))
            Assert.Null(Click(New CYVOVODesktop.CYVOVO12Results()))
            Assert.Equal({"roads", "out", "Towns"}, map.AllLayers.Select(Function(l) l.Name))
        Finally
            File.Delete(History)
            If File.Exists(saved) Then File.Move(saved, History)
        End Try
    End Sub
End Class
