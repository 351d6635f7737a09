' Locates maps and feature layers in the current ArcGIS Pro project, describes each feature
' layer's data source, and passes that description to an external program.
' ET_GetAllLayersInProject walks every map item, runs ET_GetAllFeatureLayers for each map on the
' main CIM thread through QueuedTask.Run, and joins the pipe-delimited records with "*". It then
' reads an install folder from the registry and starts WelmeRio.exe with the list as its argument.
' ET_GetLayer builds on ET_GetMapByName, and ET_AddLayerToCurrentMap builds on GetCurrentMap. Most
' functions catch their own exceptions and return Nothing or an empty string, some after showing a
' message box.
Imports System.IO
Imports ArcGIS.Core.Data
Imports ArcGIS.Core.Geometry
Imports ArcGIS.Desktop.Core
Imports ArcGIS.Desktop.Framework.Threading.Tasks
Imports ArcGIS.Desktop.Mapping
Imports Microsoft.Win32
Module EGWFunc
#Region "Helpers"
    ''' <summary>
    ''' Finds the map project item whose name equals sMapName exactly, using case-sensitive
    ''' String.Equals, and opens its map. With no match, FirstOrDefault yields Nothing, the GetMap
    ''' call then throws, and the catch shows a message and returns Nothing.
    ''' </summary>
    Public Function ET_GetMapByName(ByVal sMapName As String) As Map
        Dim sFN As String = "ET_GetMapByName"
        Try
            Dim pProject = Project.Current
            Dim mapReltedItems = pProject.GetItems(Of MapProjectItem)()
            Dim pMapPrjItm As MapProjectItem = mapReltedItems.FirstOrDefault(Function(item) item.Name.Equals(sMapName))
            Return pMapPrjItm.GetMap
        Catch ex As Exception
            MsgBox(ex.Message & "=" & sFN)
            Return Nothing
        End Try
    End Function
    Public Function ET_GetMap(pItem As MapProjectItem) As Map
        Return pItem.GetMap
    End Function
    ''' <summary>
    ''' Returns the feature layer named sLayerName in map sMapName, or Nothing when the layer is
    ''' missing or the match is not a feature layer. If ET_GetMapByName returns Nothing, FindLayers
    ''' throws and the error lands in this catch.
    ''' </summary>
    Public Function ET_GetLayer(ByVal sLayerName As String, ByVal sMapName As String) As FeatureLayer
        Dim sFN As String = "ET_GetLayer"
        Dim oLayer As Layer
        Dim pLayer As FeatureLayer = Nothing
        Try
            Dim pMap As Map = ET_GetMapByName(sMapName)
            Dim IReadOnlyLayers As IReadOnlyList(Of Layer) = pMap.FindLayers(sLayerName, False)
            If IReadOnlyLayers.Count = 0 Then Return Nothing
            ' With several layers sharing the name, the loop keeps overwriting pLayer, so the last
            ' feature layer in FindLayers order wins. For example, a raster and two feature layers
            ' all named "Roads" yield the second feature layer.
            If IReadOnlyLayers.Count > 1 Then
                For Each oLayer In IReadOnlyLayers
                    If TypeOf oLayer Is FeatureLayer Then
                        pLayer = TryCast(oLayer, FeatureLayer)
                    End If
                Next
            Else
                oLayer = IReadOnlyLayers.Item(0)
                If TypeOf oLayer Is FeatureLayer Then
                    pLayer = TryCast(oLayer, FeatureLayer)
                End If
            End If
        Return pLayer
        Catch ex As Exception
            MsgBox(ex.Message & "=" & sFN)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds one record per feature layer in pMap, in the form name|index|category|shape|path. It
    ''' opens feature classes and datastores, so it is called on the main CIM thread, as
    ''' ET_GetAllLayersInProject does through QueuedTask.Run. k records progress and is shown in the
    ''' error message.
    ''' </summary>
    Public Function ET_GetAllFeatureLayers(pMap As Map) As List(Of String)
        Dim sFN As String = "ET_GetAllFeatureLayers"
        Dim k As Integer = 0
        Try
            Dim pFLayer As FeatureLayer
            Dim pFC As FeatureClass
            Dim pDs As ArcGIS.Core.Data.Dataset
            Dim pfcDef As ArcGIS.Core.Data.FeatureClassDefinition = Nothing
            Dim pDstrInfo As ArcGIS.Core.Data.Datastore
            Dim sCS As String
            Dim sPath As String
            Dim lFeatureInfo As New List(Of String)
            Dim sType As String
            Dim sCat As String = ""
            Dim sGDB_Sdeconn As String = ""
            Dim sName As String = ""
            Dim sFN_SDE As String
            Dim bFoundDs As Boolean
            Dim bAdd2List As Boolean
            Dim oLayer As Layer
            Dim i As Integer = 0
            k = 1
            ' The flattened list includes layers inside group layers. i advances for every layer,
            ' feature or not, so the index field is the layer's position in this flattened list.
            For Each oLayer In pMap.GetLayersAsFlattenedList
                If TypeOf oLayer Is FeatureLayer Then
                    pFLayer = TryCast(oLayer, FeatureLayer)
                    bAdd2List = True
                    ' Per-layer Try: a layer whose source cannot be opened is skipped, and the
                    ' remaining layers are still processed.
                    Try
                        sName = pFLayer.Name
                        pFC = pFLayer.GetFeatureClass
                        pfcDef = pFC.GetDefinition
                        pDs = pFC
                        ' sName is replaced by the dataset name, so records carry the table name
                        ' rather than the layer's display name.
                        sName = pDs.GetName()
                        pDstrInfo = pFC.GetDatastore
                        sCS = pDstrInfo.GetConnectionString
                        ' Takes the text between the first and second "=" of the connection
                        ' string. For example, "DATABASE=C:\data\city.gdb" gives
                        ' "C:\data\city.gdb", and with table Roads, sFN_SDE becomes
                        ' "C:\data\city.gdb\Roads". A string without "=" makes this throw, and the
                        ' layer is skipped.
                        sPath = Split(sCS, "=")(1)
                        k = 11
                        sFN_SDE = Path.Combine(sPath, sName)
                        k = 12
                        bFoundDs = True

                        Dim sDsTyp As String = pDstrInfo.GetType.FullName.ToUpper()
                        Dim IndexPos As Integer = sPath.IndexOf(".gdb", StringComparison.OrdinalIgnoreCase)
                        k = 13
                        ' Any path containing ".gdb", in any case, counts as a file geodatabase.
                        ' Otherwise a FileSystemDatastore is treated as a shapefile folder and
                        ' ".shp" is appended. Every other datastore is flagged and left out of the
                        ' list.
                        If IndexPos >= 0 Then
                            sCat = "FileGDB"
                            sGDB_Sdeconn = sFN_SDE
                        Else
                            If sDsTyp = "ArcGIS.Core.Data.FileSystemDatastore".ToUpper Then
                                sCat = "Shapefile"
                                sGDB_Sdeconn = sFN_SDE & ".shp"
                            Else
                                sCat = "Unknown"
                                sGDB_Sdeconn = ""
                                bFoundDs = False
                            End If
                        End If
                        k = 14
                    Catch ex As Exception
                        bAdd2List = False
                    End Try
                    k = 2
                    If bAdd2List Then
                        k = 21
                        ' Only the four shape types below are listed. Anything else, such as
                        ' multipatch, clears bFoundDs, and the layer is dropped.
                        If pfcDef.GetShapeType = GeometryType.Polygon Then
                            sType = "Polygon"
                        ElseIf pfcDef.GetShapeType = GeometryType.Polyline Then
                            sType = "Polyline"
                        ElseIf pfcDef.GetShapeType = GeometryType.Multipoint Then
                            sType = "Multipoint"
                        ElseIf pfcDef.GetShapeType = GeometryType.Point Then
                            sType = "Point"
                        Else
                            sType = "Unknown"
                            bFoundDs = False
                        End If
                        If bFoundDs Then
                            ' Example record: "Roads|3|FileGDB|Polyline|C:\data\city.gdb\Roads".
                            lFeatureInfo.Add(sName & "|" & i.ToString & "|" & sCat & "|" & sType & "|" & sGDB_Sdeconn)
                        End If
                        k = 22
                    End If
                End If
                i += 1
            Next oLayer
            Return lFeatureInfo
        Catch ex As Exception
            MsgBox(ex.Message & "=" & sFN & "=" & k.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the names of top-level feature layers whose shape matches the code in sTyp. Unlike
    ''' ET_GetAllFeatureLayers, pMap.Layers does not descend into group layers. An unrecognised code
    ''' returns an empty list. A layer whose feature class cannot be opened aborts the whole call,
    ''' which then returns Nothing.
    ''' </summary>
    Public Function ET_GetFeatureLayers(pMap As Map, sTyp As String) As List(Of String)
        Dim sFN As String = "ET_GetFeatureLayers"
        Dim k As Integer = 0
        Try
            Dim pFLayer As FeatureLayer
            Dim pFC As FeatureClass
            Dim pFCDef As ArcGIS.Core.Data.FeatureClassDefinition
            Dim lLayerSel As New List(Of String)
            For Each oLayer In pMap.Layers
                If TypeOf oLayer Is FeatureLayer Then
                    pFLayer = TryCast(oLayer, FeatureLayer)
                    pFC = pFLayer.GetFeatureClass
                    pFCDef = pFC.GetDefinition
                    Select Case sTyp
                        Case "Polygon"
                            If pFCDef.GetShapeType = GeometryType.Polygon Then lLayerSel.Add(pFLayer.Name)
                        Case "Polyline"
                            If pFCDef.GetShapeType = GeometryType.Polyline Then lLayerSel.Add(pFLayer.Name)
                        Case "PgPl"
                            If pFCDef.GetShapeType = GeometryType.Polyline Or pFCDef.GetShapeType = GeometryType.Polygon Then lLayerSel.Add(pFLayer.Name)
                        Case "PgPlMp"
                            If pFCDef.GetShapeType = GeometryType.Polyline Or pFCDef.GetShapeType = GeometryType.Polygon Or pFCDef.GetShapeType = GeometryType.Multipoint Then lLayerSel.Add(pFLayer.Name)
                        Case "Point"
                            If pFCDef.GetShapeType = GeometryType.Point Then lLayerSel.Add(pFLayer.Name)
                        Case "Multipoint"
                            If pFCDef.GetShapeType = GeometryType.Multipoint Then lLayerSel.Add(pFLayer.Name)
                        ' "All" takes every known shape except polygons, while "AllMp" also takes
                        ' polygons. For a map with one polygon layer and one point layer, "All"
                        ' returns only the point layer and "AllMp" returns both.
                        Case "All"
                            If pFCDef.GetShapeType <> GeometryType.Polygon And pFCDef.GetShapeType <> GeometryType.Unknown Then lLayerSel.Add(pFLayer.Name)
                        Case "AllMp"
                            If pFCDef.GetShapeType <> GeometryType.Unknown Then lLayerSel.Add(pFLayer.Name)
                    End Select
                End If
            Next oLayer
            Return lLayerSel
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads InstallPath from the 64-bit registry view, trying the machine hive first and the
    ''' current-user hive only when the machine key is absent. If the key exists but lacks the
    ''' value, GetValue returns Nothing and ToString throws. That error, like any other here,
    ''' returns "".
    ''' </summary>
    Friend Function ET_GetInstallPath() As String
        Try
            Dim sPath As String = ""
            Dim sNodeString As String = "SOFTWARE\MiviLin\VelriVan"
            Dim sValueString As String = "InstallPath"
            Using RegBase As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64),
                  RegBaseEt As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry64)
                Using RegKey As RegistryKey = RegBase.OpenSubKey(sNodeString)
                    If RegKey IsNot Nothing Then
                        sPath = RegKey.GetValue(sValueString).ToString
                    Else
                        Using RegKeyEt As RegistryKey = RegBaseEt.OpenSubKey(sNodeString)
                            If RegKeyEt IsNot Nothing Then
                                sPath = RegKeyEt.GetValue(sValueString).ToString
                            Else
                            End If
                        End Using
                    End If
                End Using
            End Using
            Return sPath
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' MapView.Active is Nothing when no map view is active, so the property access throws and
    ''' Nothing is returned.
    ''' </summary>
    Friend Function GetCurrentMap() As Map
        Try
            Return MapView.Active.Map
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "UI"
    ''' <summary>
    ''' sSelect is fixed to "All", so the name test always passes and every map in the project
    ''' contributes its records.
    ''' </summary>
    Public Async Sub ET_GetAllLayersInProject()
        Dim sFN As String = "ET_GetAllLayersInProject"
        Dim k As Integer = 0
        Dim pProject = Project.Current
        Dim mapReltedItems = pProject.GetItems(Of MapProjectItem)()
        Dim pMapPrj As Map
        Dim sMapName As String
        Dim lAllLayers As List(Of String)
        Dim sSelect As String
        sSelect = "All"
        Try
            Dim sAllLayers As String = String.Empty
            Dim sAllLayersAlias As String = String.Empty
            k = 1
            Dim iRecordCount As Integer = 0
            ' Each map is opened on the main CIM thread, and the lambda appends to captured
            ' variables. The Await returns here before the next map starts, so maps are processed
            ' in order and iRecordCount counts across all maps.
            For Each pItem As MapProjectItem In mapReltedItems
                Await QueuedTask.Run(Sub()
                                         pMapPrj = pItem.GetMap
                                         sMapName = pMapPrj.Name.ToString
                                         If sSelect = sMapName Or sSelect = "All" Then
                                             lAllLayers = ET_GetAllFeatureLayers(pMapPrj)
                                             If lAllLayers IsNot Nothing Then
                                                 If lAllLayers.Count > 0 Then
                                                     For Each sLayer As String In lAllLayers
                                                         If sAllLayers = String.Empty Then
                                                             sAllLayers = sAllLayers & sLayer
                                                             If iRecordCount < 25 Then
                                                                 sAllLayersAlias = sAllLayersAlias & sLayer
                                                             End If
                                                         Else
                                                             sAllLayers = sAllLayers & "*" & sLayer
                                                             ' The first record is always added, then only while
                                                             ' iRecordCount < 20, so the alias list holds at most 20
                                                             ' records. With 30 records the full list has 30 and
                                                             ' the alias list has 20.
                                                             If iRecordCount < 20 Then
                                                                 sAllLayersAlias = sAllLayersAlias & "*" & sLayer
                                                             End If
                                                         End If
                                                         iRecordCount = iRecordCount + 1
                                                     Next
                                                 End If
                                             End If
                                         End If
                                     End Sub)
            Next pItem
            k = 11
            ' Quoting the joined list makes it reach the program as one command-line argument even
            ' when paths contain spaces.
            sAllLayers = """" & sAllLayers & """"
            sAllLayersAlias = """" & sAllLayersAlias & """"
            Dim sPath As String = ""
            Dim sNodeString As String = "SOFTWARE\MiviLin\VelriVan"
            Dim sValueString As String = "InstallPath"
            k = 12
            ' Same registry lookup as ET_GetInstallPath, except that here a missing value throws
            ' into the outer catch and shows a message.
            Using RegBase As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64)
            k = 13
            Using RegBaseEt As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Registry64)
            k = 14
            Using RegKey As RegistryKey = RegBase.OpenSubKey(sNodeString)
            k = 15
            If RegKey IsNot Nothing Then
                sPath = RegKey.GetValue(sValueString).ToString
            Else
                Using RegKeyEt As RegistryKey = RegBaseEt.OpenSubKey(sNodeString)
                    If RegKeyEt IsNot Nothing Then
                        sPath = RegKeyEt.GetValue(sValueString).ToString
                    End If
                End Using
            End If
            End Using
            End Using
            End Using
            k = 16
            ' When no key is found, sPath is empty and this checks "\WelmeRio.exe".
            Dim sExePath As String = (sPath & "\WelmeRio.exe").Replace("\"c, Path.DirectorySeparatorChar)
            If Not File.Exists(sExePath) Then
                MsgBox("ET GeoWizards not installed or not correctly configured!" & Environment.NewLine &
                       "Open ET GeoWizards dialog from Windows ==> Settings to correct.")
                Return
            End If
            k = 21
            Dim ps As New Process
            ' Start is tried first with the full list. If it throws, it is retried with the
            ' shorter alias list, and then with no arguments so the program still opens.
            Try : k = 22
                ps.StartInfo.FileName = sExePath
                k = 23
                ps.StartInfo.Arguments = sAllLayers
                k = 24
                ps.Start()
            Catch ex As Exception
                Try : ps = New Process
                    k = 25
                    ps.StartInfo.FileName = sExePath
                    ps.StartInfo.Arguments = sAllLayersAlias
                    k = 26
                    ps.Start()
                Catch ex1 As Exception
                    ps = New Process
                    k = 27
                    ps.StartInfo.FileName = sExePath
                    ps.StartInfo.Arguments = ""
                    k = 28
                    ps.Start()
                End Try
                k = 27
            End Try
            k = 28
            Dim iPID As Integer = ps.Id
            ' Dispose frees only the Process object's resources; the started program keeps
            ' running.
            ps.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & "=" & sFN & "=" & k.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' sPathTo must be an absolute path or URI, since New Uri rejects relative paths; that error
    ''' falls into the catch. In the catch, Err.Description holds the caught exception's message.
    ''' </summary>
    Public Async Sub ET_AddLayerToCurrentMap(ByVal sPathTo As String)
        Dim pProject = Project.Current
        Try
            Dim pMap As Map = GetCurrentMap()
            If pMap Is Nothing Then
                MsgBox("Make a Map Active and try again")
                Return
            End If
            Dim pUri As New Uri(sPathTo)
            Await QueuedTask.Run(Sub()
                                     ' Position 0 places the new layer at the top of the map's
                                     ' layer list. The call runs on the main CIM thread, as layer
                                     ' creation requires.
                                     LayerFactory.Instance.CreateLayer(pUri, pMap, 0, "")
                                 End Sub)
        Catch ex As Exception
            MsgBox(Err.Description & Environment.NewLine & "or Dataset does not exist!")
        End Try
    End Sub

#End Region

End Module
