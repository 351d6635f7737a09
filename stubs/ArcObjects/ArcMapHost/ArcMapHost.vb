' Example host for the ArcMap add-in (CYVOVODesktop) on the stand-in in stubs/ArcObjects. It does the host's
' part: reads the add-in's Config.esriaddinx, creates the buttons it names, opens a document whose focus map has
' two small layers (made with ogr2ogr) and clicks the buttons. A timer plays the user on the dialogs the clicks
' open: in the results history it picks the first run's output and presses Add to Map; message boxes are printed
' and closed.
'   ArcMapHost.exe <add-in build folder>/Config.esriaddinx <folder of WelmeRio.exe> [<button id> ...]
' The program folder is written as InstallPath under HKCU\SOFTWARE\MiviLin\VelriVan; with no button ids every
' button of Config.esriaddinx is clicked in order.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Module ArcMapHost
    Private ReadOnly Clicks As New Queue(Of KeyValuePair(Of String, ESRI.ArcGIS.Desktop.AddIns.Button))
    Private Clicking As Boolean
    Private Idle As Integer
    Private TheMap As Map

    <STAThread>
    Sub Main(args As String())
        If args.Length < 2 Then
            Console.WriteLine("usage: ArcMapHost.exe <Config.esriaddinx> <folder of WelmeRio.exe> [<button id> ...]")
            Environment.Exit(2)
        End If
        Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\MiviLin\VelriVan")
            key.SetValue("InstallPath", Path.GetFullPath(args(1)))
        End Using

        ' The document: a focus map with a point shapefile on top of a polyline feature class in a file geodatabase.
        Dim data As String = Path.Combine(Path.GetTempPath(), "ArcMapHost")
        Directory.CreateDirectory(data)
        MakeLayer(data, "towns.shp", "-f ""ESRI Shapefile""", "Point", "[10,50]")
        MakeLayer(data, "data.gdb", "-f OpenFileGDB -nln roads", "LineString", "[[10,50],[11,51],[12,51]]")
        MakeLayer(data, "road_points.shp", "-f ""ESRI Shapefile""", "MultiPoint", "[[10,50],[11,51],[12,51]]")
        TheMap = New Map()
        Dim gdb = CType(New ESRI.ArcGIS.DataSourcesGDB.FileGDBWorkspaceFactory().OpenFromFile(Path.Combine(data, "data.gdb"), 0), IFeatureWorkspace)
        TheMap.AddLayer(New FeatureLayer With {.Name = "Roads", .FeatureClass = gdb.OpenFeatureClass("roads")})
        Dim shapefiles = CType(New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(data, 0), IFeatureWorkspace)
        TheMap.AddLayer(New FeatureLayer With {.Name = "Towns", .FeatureClass = shapefiles.OpenFeatureClass("towns.shp")})
        ESRI.ArcGIS.Desktop.AddIns.AddIn.Hook = New ESRI.ArcGIS.Framework.Application(New ESRI.ArcGIS.ArcMapUI.MxDocument(TheMap))

        ' A results history with one run whose output is a third small file, unless the user already has one, where
        ' the add-in and the engine keep it (ET_Temp in the user's temp folder cut after its first Temp or tmp folder).
        Dim history As String = Path.Combine(System.Text.RegularExpressions.Regex.Match(Path.GetTempPath().TrimEnd(Path.DirectorySeparatorChar), "^(.*[\\/](temp|tmp)$|.*?[\\/](temp|tmp)(?=[\\/]))", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Value, "ET_Temp", "CYVOVO_History.xml")
        If Not File.Exists(history) Then
            Directory.CreateDirectory(Path.GetDirectoryName(history))
            File.WriteAllText(history, String.Format("<root><PolylinesToPoints Input=""{0}"" Input2="""" Output=""{1}"" Success=""True"" Parameters="""" /></root>",
                                                     Path.Combine(data, "data.gdb", "roads"), Path.Combine(data, "road_points.shp")))
        End If

        ' The add-in, as its Config.esriaddinx declares it.
        Dim config = XDocument.Load(args(0))
        Dim ns As XNamespace = config.Root.Name.Namespace
        Dim addInElement = config.Root.Element(ns + "AddIn")
        Dim addIn = Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(args(0))), addInElement.@library))
        Console.WriteLine("[host] add-in {0}: {1}", config.Root.Element(ns + "Name").Value, addIn.GetName().Name)
        Dim wanted = args.Skip(2).ToList()
        For Each b In addInElement.Descendants(ns + "Commands").Elements(ns + "Button")
            If wanted.Count = 0 OrElse wanted.Contains(b.@id) Then
                Dim button = CType(Activator.CreateInstance(addIn.GetType(addInElement.@namespace & "." & b.@class, True)), ESRI.ArcGIS.Desktop.AddIns.Button)
                Clicks.Enqueue(New KeyValuePair(Of String, ESRI.ArcGIS.Desktop.AddIns.Button)(b.@id & " (" & b.@caption & ")", button))
            Else
                Console.WriteLine("[host] not clicked: {0} ({1})", b.@id, b.@caption)
            End If
        Next

        Dim timer As New Timer With {.Interval = 500}
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
        ' Clicks are posted to this thread's message loop: the host runs its buttons on its UI thread.
        System.Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Application.Run()
    End Sub

    Private Sub MakeLayer(folder As String, name As String, options As String, geomType As String, coordinates As String)
        Dim target As String = Path.Combine(folder, name)
        If File.Exists(target) OrElse Directory.Exists(target) Then Return
        Dim json As String = Path.Combine(folder, Path.GetFileNameWithoutExtension(name) & ".json")
        File.WriteAllText(json, "{""type"":""FeatureCollection"",""features"":[{""type"":""Feature"",""properties"":{""id"":1},""geometry"":{""type"":""" &
                                geomType & """,""coordinates"":" & coordinates & "}}]}")
        Using p = Process.Start(New ProcessStartInfo("ogr2ogr", options & " """ & target & """ """ & json & """") With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        File.Delete(json)
    End Sub

    ' The user answers the dialog a click opened; the host clicks the next button once nothing is open and the
    ' last click had two seconds.
    Private Sub Tick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim tree = f.Controls.Find("tvHistory", True)
            If tree.Length = 1 Then
                Dim tv = CType(tree(0), TreeView)
                tv.SelectedNode = tv.Nodes(0).LastNode
                Console.WriteLine("[user] results history: picks '{0}', Add to Map", tv.SelectedNode.Text)
                CType(f.Controls.Find("bAddToMap", True)(0), Button).PerformClick()
            Else
                Dim text = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                Console.WriteLine("[user] message: {0}", If(text Is Nothing, f.Text, text.GetValue(f)))
                f.Close()
            End If
            Idle = 0
        Next
        If Clicking Then Return
        Idle += 1
        If Idle < 4 Then Return
        Idle = 0
        If Clicks.Count = 0 Then
            Console.WriteLine("[host] focus map: {0}", String.Join(", ", TheMap.AllLayers.Select(Function(l) l.Name)))
            Application.Exit()
            Return
        End If
        Dim click = Clicks.Dequeue()
        Dim button = click.Value
        ' The host refreshes a button before the user can click it; a disabled button is not clicked.
        CallHook(button, "OnUpdate")
        If Not button.Enabled Then
            Console.WriteLine("[host] disabled: {0}", click.Key)
            Return
        End If
        Console.WriteLine("[host] click {0}", click.Key)
        Clicking = True
        ' Posted, not run in this tick, so the timer keeps ticking while the click shows a dialog.
        System.Threading.SynchronizationContext.Current.Post(
            Sub(state)
                Try
                    CallHook(button, "OnClick")
                Finally
                    Clicking = False
                End Try
            End Sub, Nothing)
    End Sub

    Private Sub CallHook(button As ESRI.ArcGIS.Desktop.AddIns.Button, name As String)
        GetType(ESRI.ArcGIS.Desktop.AddIns.Button).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(button, Nothing)
    End Sub
End Module
