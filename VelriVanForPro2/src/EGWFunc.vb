' Connects ArcGIS Pro maps to an external program. It gathers the usable feature layers of every
' map in the project, encodes each one as a pipe-separated record, and joins the records with "*".
' It then starts the program found under an install path read from the registry, passing the
' joined records as one quoted argument. ET_GetAllFeatureLayers builds the records inside
' QueuedTask.Run, because reading feature classes and their definitions needs the ArcGIS Pro
' worker thread. The results button goes the other way: it reads a history file from a temp
' folder, lets a form return a dataset path, and adds that dataset to the active map.
Imports GarteMex
Imports ArcGIS.Desktop
Imports ArcGIS.Desktop.Framework
Imports ArcGIS.Desktop.Framework.Contracts
Imports ArcGIS.Desktop.Core
Imports ArcGIS.Desktop.Framework.Threading.Tasks
Imports ArcGIS.Desktop.Mapping
Imports ArcGIS.Desktop.Framework.Dialogs
Imports ArcGIS.Core.Data
Imports ArcGIS.Core.Geometry
Imports System.Runtime.InteropServices.Marshal


Module EGWFunc
    ''' <summary>
    ''' Finds a project map by its item name, using a case-sensitive Equals. If no item matches,
    ''' FirstOrDefault yields Nothing and the GetMap call throws, so the catch shows the exception
    ''' text and returns Nothing.
    ''' </summary>
    Public Function ET_GetMapByName(MapName As String) As Map
        Try
            Dim prj As Project = Project.Current
            Dim en As IEnumerable(Of MapProjectItem) = prj.GetItems(Of MapProjectItem)()
            Return en.FirstOrDefault(Function(item As MapProjectItem) item.Name.Equals(MapName)).GetMap()
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function
    Public Function ET_GetMap(pItem As MapProjectItem) As Map
        Return pItem.GetMap()
    End Function
    ''' <summary>
    ''' Searches the named map for layers named sLayerName and returns a FeatureLayer or Nothing.
    ''' When several layers share the name, the loop keeps overwriting pFL, so the last FeatureLayer
    ''' in FindLayers order wins. A missing map makes map.FindLayers throw, which ends in the catch.
    ''' </summary>
    Public Function ET_GetLayer(sLayerName As String, sMapName As String) As FeatureLayer
        Dim pFL As FeatureLayer = Nothing
        Try
            Dim map = ET_GetMapByName(sMapName)
            Dim layLst As IReadOnlyList(Of Layer)
            layLst = map.FindLayers(sLayerName, False)
            If layLst.Count = 0 Then
                ET_GetLayer = Nothing
                Exit Function
            ElseIf layLst.Count > 1 Then
                For Each lay As Layer In layLst
                    If TypeOf lay Is FeatureLayer Then
                        pFL = TryCast(lay, FeatureLayer)
                    End If
                Next
            Else
                ' With exactly one match, a non-feature layer leaves pFL as Nothing, and that is
                ' what gets returned.
                Dim lay As Layer
                lay = layLst.Item(0)
                If TypeOf lay Is FeatureLayer Then
                    pFL = TryCast(lay, FeatureLayer)
                End If
            End If
            ET_GetLayer = pFL
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns one record per readable feature layer in the form "datasetName|position|FileGDB or
    ''' Shapefile|shapeType|fullPath". Layers of unknown storage or shape are left out.
    ''' </summary>
    Public Function ET_GetAllFeatureLayers(pMap As Map) As List(Of String)
        Try

            Dim pFL As FeatureLayer
            Dim L As Layer
            Dim pFC As FeatureClass
            Dim pFCDef As FeatureClassDefinition = Nothing

            Dim pDataset As Dataset
            Dim pDStore As Datastore

            Dim sConn As String
            Dim sDsName As String
            Dim sFClName As String
            Dim sLDS As String
            Dim sFileTp As String
            Dim sDsPath As String
            Dim sShpTyp As String
            Dim lDataOK As Boolean

            Dim pFCNames As List(Of String) = New List(Of String)

            sFileTp = ""
            sDsPath = ""
            sFClName = ""
            ' Counts every entry of the flattened list, including group layers and non-feature
            ' layers. A record's position is therefore its index in that flattened list, not its
            ' index among feature layers.
            Dim layerPosition = 0
            For Each L In pMap.GetLayersAsFlattenedList()
                If TypeOf L Is FeatureLayer Then
                    pFL = TryCast(L, FeatureLayer)
                    Dim layerReadOk As Boolean = True
                    Try
                        sFClName = pFL.Name
                        pFC = pFL.GetFeatureClass
                        pFCDef = pFC.GetDefinition
                        pDataset = pFC
                        ' Overwrites the display name taken just above with the dataset name, so
                        ' the record carries the name stored in the data source.
                        sFClName = pDataset.GetName

                        pDStore = pFC.GetDatastore
                        sConn = pDStore.GetConnectionString
                        ' Takes the text between the first and second "=" as the data source path.
                        ' For example, "DATABASE=C:\data\a.gdb" gives "C:\data\a.gdb". A
                        ' connection string without "=" throws here and only this layer is
                        ' skipped.
                        sDsName = Split(sConn, "=")(1)

                        ' Continuing the example, dataset "Roads" gives "C:\data\a.gdb\Roads".
                        ' This is the path sent for a file geodatabase.
                        sLDS = IO.Path.Combine(sDsName, sFClName)
                        ' Reset for each layer, so one rejected layer does not keep later layers
                        ' out.
                        lDataOK = True
                        Dim clsName As String = pDStore.GetType.FullName.ToUpper

                        ' Any path containing ".gdb" in any letter case counts as a file
                        ' geodatabase, before the datastore class is even looked at.
                        Dim idx As Integer = sDsName.IndexOf(".gdb", StringComparison.OrdinalIgnoreCase)
                        If idx >= 0 Then
                            sFileTp = "FileGDB"
                            sDsPath = sLDS
                        Else
                            ' Compares the datastore's full .NET type name after upper-casing both
                            ' sides. Folder-based data then gets ".shp" added to form the
                            ' shapefile path.
                            If clsName = "ArcGIS.Core.Data.FileSystemDatastore".ToUpper Then
                                sFileTp = "Shapefile"
                                sDsPath = sLDS & ".shp"
                            Else
                                sFileTp = "Unknown"
                                sDsPath = ""
                                lDataOK = False
                            End If
                        End If
                    Catch ex As Exception
                        ' Any failure while reading one layer skips only that layer. pFCDef is
                        ' then not used, because the shape test below runs only when layerReadOk is True.
                        layerReadOk = False
                    End Try
                    If layerReadOk Then
                        ' Only point, polyline, polygon and multipoint classes are accepted. Any
                        ' other shape type clears lDataOK, so the layer is left out of the list.
                        If pFCDef.GetShapeType = GeometryType.Point Then
                            sShpTyp = "Point"
                        ElseIf pFCDef.GetShapeType = GeometryType.Polyline Then
                            sShpTyp = "Polyline"
                        ElseIf pFCDef.GetShapeType = GeometryType.Polygon Then
                            sShpTyp = "Polygon"
                        ElseIf pFCDef.GetShapeType = GeometryType.Multipoint Then
                            sShpTyp = "Multipoint"
                        Else
                            sShpTyp = "Unknown"
                            lDataOK = False
                        End If
                        If lDataOK Then
                            pFCNames.Add(sFClName & "|" & layerPosition.ToString & "|" & sFileTp & "|" & sShpTyp & "|" & sDsPath)
                        End If
                    End If
                End If
                layerPosition += 1
            Next

            Return pFCNames
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the display names of the map's feature layers that match a shape filter keyword; an
    ''' unrecognised keyword gives an empty list. Only pMap.Layers is walked, so layers nested in
    ''' group layers are not seen. There is no per-layer catch, so one unreadable layer makes the
    ''' whole call show a message and return Nothing.
    ''' </summary>
    Public Function ET_GetFeatureLayers(pMap As Map, sTyp As String) As List(Of String)
        Try

            Dim pFL As FeatureLayer
            Dim L As Layer
            Dim pFC As FeatureClass
            Dim pFCDef As FeatureClassDefinition

            Dim pFCNames As List(Of String) = New List(Of String)

            For Each L In pMap.Layers
                If TypeOf L Is FeatureLayer Then
                    pFL = TryCast(L, FeatureLayer)
                    pFC = pFL.GetFeatureClass
                    pFCDef = pFC.GetDefinition
                    Select Case sTyp
                        Case "Polygon"
                            If pFCDef.GetShapeType = GeometryType.Polygon Then
                                pFCNames.Add(pFL.Name)
                            End If
                        Case "Polyline"
                            If pFCDef.GetShapeType = GeometryType.Polyline Then
                                pFCNames.Add(pFL.Name)
                            End If
                        Case "PgPl"
                            If pFCDef.GetShapeType = GeometryType.Polyline Or
                                       pFCDef.GetShapeType = GeometryType.Polygon Then
                                pFCNames.Add(pFL.Name)
                            End If
                        Case "PgPlMp"
                            If pFCDef.GetShapeType = GeometryType.Polyline Or
                                pFCDef.GetShapeType = GeometryType.Polygon Or
                                pFCDef.GetShapeType = GeometryType.Multipoint Then
                                pFCNames.Add(pFL.Name)
                            End If
                        Case "Point"
                            If pFCDef.GetShapeType = GeometryType.Point Then
                                pFCNames.Add(pFL.Name)
                            End If
                        Case "Multipoint"
                            If pFCDef.GetShapeType = GeometryType.Multipoint Then
                                pFCNames.Add(pFL.Name)
                            End If
                        ' "All" keeps every known shape except polygons, while "AllMp" below also
                        ' keeps polygons.
                        Case "All"
                            If pFCDef.GetShapeType <> GeometryType.Polygon And pFCDef.GetShapeType <> GeometryType.Unknown Then
                                pFCNames.Add(pFL.Name)
                            End If
                        Case "AllMp"
                            If pFCDef.GetShapeType <> GeometryType.Unknown Then
                                pFCNames.Add(pFL.Name)
                            End If
                    End Select

                End If
            Next

            Return pFCNames
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads the install path from the 64-bit registry view. The machine-wide key is tried first,
    ''' and the current-user key only when the machine key does not exist. If a key exists but has
    ''' no InstallPath value, GetValue returns Nothing and ToString throws, so the function returns
    ''' "". That also means it does not go on to try the user key.
    ''' </summary>
    Friend Function ET_GetInstallPath() As String
        Dim sInstallPath As String
        Try
            sInstallPath = ""
            Dim sRegKey As String = "SOFTWARE\MiviLin\VelriVan"
            Dim sKey As String = "InstallPath"
            Using lmBase As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64),
                  cuBase As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry64)

                Using lmReg As Microsoft.Win32.RegistryKey = lmBase.OpenSubKey(sRegKey)
                    If Not lmReg Is Nothing Then
                        sInstallPath = lmReg.GetValue(sKey).ToString()
                    Else
                        Using regKey As Microsoft.Win32.RegistryKey = cuBase.OpenSubKey(sRegKey)
                            If Not regKey Is Nothing Then
                                sInstallPath = regKey.GetValue(sKey).ToString()
                            Else

                            End If
                        End Using
                    End If
                End Using
            End Using
            Return sInstallPath
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Because this is an Async Sub, the calling OnClick gets control back at the first Await and
    ''' cannot see later exceptions; this method's own catch handles them. Each map is read in turn
    ''' on the worker thread, and the records are appended into one string.
    ''' </summary>
    Public Async Sub ET_GetAllLayersInProject()
        Dim ActiveMap As Map
        Dim MapName As String
        Dim LayerNames As List(Of String)
        Dim CurrentProject As Project = Project.Current
        Dim ProjectItems As IEnumerable(Of MapProjectItem) = CurrentProject.GetItems(Of MapProjectItem)()
        Try
            Dim LayerNameList As String = String.Empty

            For Each ProjectItem As MapProjectItem In ProjectItems
                Await QueuedTask.Run(Sub()
                                         ActiveMap = ProjectItem.GetMap()
                                         MapName = ActiveMap.Name.ToString()
                                         LayerNames = ET_GetAllFeatureLayers(ActiveMap)
                                         If LayerNames IsNot Nothing AndAlso LayerNames.Count > 0 Then
                                             For Each sName As String In LayerNames
                                                 If LayerNameList = String.Empty Then
                                                     ' With two records R1 and R2 the list becomes
                                                     ' "R1*R2". The quotes added below make it
                                                     ' "\"R1*R2\"", so spaces in paths stay within one
                                                     ' command-line argument.
                                                     LayerNameList = LayerNameList & sName
                                                 Else
                                                     LayerNameList = LayerNameList & "*" & sName
                                                 End If
                                             Next
                                         End If
                                     End Sub)
            Next
            LayerNameList = """" & LayerNameList & """"

            Dim InstallPath As String = ""
            Dim RegistryKeyPath As String = "SOFTWARE\MiviLin\VelriVan"
            Dim RegistryValueName As String = "InstallPath"
            ' Repeats the lookup in ET_GetInstallPath. Here, though, a missing value throws into
            ' this method's catch, which shows the error, instead of yielding "".
            Using LocalMachineBase As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64),
                  CurrentUserBase As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry64)

                Using LocalMachineKey As Microsoft.Win32.RegistryKey = LocalMachineBase.OpenSubKey(RegistryKeyPath)
                    If Not LocalMachineKey Is Nothing Then
                        InstallPath = LocalMachineKey.GetValue(RegistryValueName).ToString()
                    Else
                        Using CurrentUserKey As Microsoft.Win32.RegistryKey = CurrentUserBase.OpenSubKey(RegistryKeyPath)
                            If Not CurrentUserKey Is Nothing Then
                                InstallPath = CurrentUserKey.GetValue(RegistryValueName).ToString()
                            End If
                        End Using
                    End If
                End Using
            End Using

            ' Backslashes are converted to the platform separator, so the same text works where
            ' the separator is "/".
            Dim ExePath As String = (InstallPath & "\WelmeRio.exe").Replace("\"c, IO.Path.DirectorySeparatorChar)
            If Not System.IO.File.Exists(ExePath) Then
                MsgBox("ET GeoWizards not installed or not correctly configured!" & vbNewLine & "Open ET GeoWizards dialog from Windows ==> Settings to correct.")
                Exit Sub
            End If
            ' Disposing the Process object only releases the handle held by this process. The
            ' started program keeps running.
            Using Process As New Diagnostics.Process()
                Process.StartInfo.FileName = ExePath
                Process.StartInfo.Arguments = LayerNameList

                Process.Start()
                Dim ProcessId As Integer = Process.Id
            End Using

        Catch Exception As System.Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Adds the dataset at LayerPath to the active map. The active map is looked up on the calling
    ''' thread, and the layer is created on the worker thread. A path that cannot form a Uri throws
    ''' UriFormatException, which is reported by the same message as a missing dataset.
    ''' </summary>
    Public Async Sub ET_AddLayerToCurrentMap(LayerPath As String)
        Dim CurrentProject As Project = Project.Current
        Try
            Dim ActiveMap As Map
            ActiveMap = GetCurrentMap()
            If ActiveMap Is Nothing Then
                MsgBox("Make a Map Active and try again")
                Exit Sub
            End If
            Dim LayerUri As Uri = New Uri(LayerPath)
            Await QueuedTask.Run(Sub()
                                     LayerFactory.Instance.CreateLayer(LayerUri, DirectCast(ActiveMap, ILayerContainerEdit))
                                 End Sub)
        Catch Exception As System.Exception
            MsgBox(Err.Description & vbNewLine & "or Dataset does not exist!")
        End Try
    End Sub

    ''' <summary>
    ''' MapView.Active is Nothing when no map view is active, so reading .Map throws and the
    ''' function returns Nothing. Callers use that as their "no active map" test.
    ''' </summary>
    Friend Function GetCurrentMap() As Map
        Try
            Return MapView.Active.Map
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


End Module
Class RunCYVOVOButton
    Inherits Button
    ''' <summary>
    ''' The Try here only covers the synchronous part of ET_GetAllLayersInProject, up to its first
    ''' Await.
    ''' </summary>
    Protected Overrides Sub OnClick()
        Dim prj As Project = Project.Current
        Try
            ET_GetAllLayersInProject()
        Catch ex As Exception
        Finally
            prj = Nothing
        End Try

    End Sub
End Class

Class CYVOVO12UG
    Inherits Button
    Protected Overrides Sub OnClick()
        Try
            ' The help file is looked for in the same registry install folder that holds the
            ' external program.
            Dim sUGPath As String = ET_GetInstallPath()
            Dim sTrg As String
            ' If the install path is empty, this becomes "\VelriVan.chm", and the existence
            ' check below reports the guide as not found.
            sTrg = (sUGPath & "\" & "VelriVan.chm").Replace("\"c, IO.Path.DirectorySeparatorChar)
            If Not System.IO.File.Exists(sTrg) Then
                MsgBox("ET GeoWizards User Guide not found.")
                Exit Sub
            End If
            Using prcs As New Process()
                prcs.StartInfo.FileName = sTrg
                prcs.Start()
                Dim id As Integer = prcs.Id
            End Using
        Catch ex As Exception
            MsgBox("Error opening ET GeoWizards User Guide!")
        End Try
    End Sub
End Class
Class CYVOVO12Results
    Inherits Button
    Protected Overrides Sub OnClick()
        Try
            Dim sHistFilePath As String
            Dim sLayerPath As String = ""
            Dim sWinTmp As String
            Dim sHist As String
            ' The user's temp folder (Mono reads no user-level environment variables) as the engine's log writer
            ' (ralleTra's ETLogs) takes it: cut after its first Temp or tmp folder unless it ends in one, so a
            ' TMPDIR of /tmp/user/0 still finds the history the engine wrote to /tmp/ET_Temp. The history
            ' file is expected at %TEMP%\ET_Temp\CYVOVO_History.xml.
            sWinTmp = System.Text.RegularExpressions.Regex.Match(System.IO.Path.GetTempPath().TrimEnd(System.IO.Path.DirectorySeparatorChar), "^(.*[\\/](temp|tmp)$|.*?[\\/](temp|tmp)(?=[\\/]))", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Value
            ' If no temp or tmp folder was found, the match value is "". The combined path is then
            ' relative, "ET_Temp\CYVOVO_History.xml", and is resolved against the current
            ' directory.
            sHist = IO.Path.Combine("ET_Temp", "CYVOVO_History.xml")
            sHistFilePath = IO.Path.Combine(sWinTmp, sHist)
            If Not System.IO.File.Exists(sHistFilePath) Then
                MsgBox("No history file found")
                Exit Sub
            End If

            ' The active map is checked before the form opens, so a chosen result always has a map
            ' to go into.
            Dim ActiveMap = GetCurrentMap()
            If ActiveMap Is Nothing Then
                MsgBox("Make a Map Active and try again")
                Exit Sub
            End If

            Dim HV As GarteMex.EtHistoryViewForm = New GarteMex.EtHistoryViewForm(sHistFilePath)
            HV.Text = "ET GeoWizards Results"
            With HV
                Dim res As System.Windows.Forms.DialogResult = .ShowDialog()
                If res = System.Windows.Forms.DialogResult.OK Then
                    sLayerPath = .ReturnPath
                    ' ET_AddLayerToCurrentMap is an Async Sub, so the form is disposed while the
                    ' layer is still being added on the worker thread. Its failures are reported
                    ' there, not in this catch.
                    ET_AddLayerToCurrentMap(sLayerPath)
                End If
            End With
            HV.Dispose()
        Catch ex As Exception
            MsgBox(Err.Description)
        Finally
        End Try
    End Sub
End Class
