' Reads the external program's install folder from the registry, describes the focus map's feature
' layers as delimited text, and reopens a feature class from a path string so it can be added to
' the map. Paths are built with backslashes and then switched to the platform separator. The
' splitters search for that separator, so a path must be normalized before it is classified or
' split. Most functions catch all exceptions and return an empty string, Unknown or Nothing, so
' callers test results instead of handling errors.
Option Strict Off

Imports System.IO

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesOleDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

Module ETFunctions

    ''' <summary>
    ''' Returns the InstallPath value from the 64-bit registry view. It looks under LocalMachine
    ''' first and under CurrentUser only when the LocalMachine subkey is absent. If the LocalMachine
    ''' subkey exists but lacks the value, GetValue yields Nothing and ToString throws, so the catch
    ''' returns an empty string without trying CurrentUser. Callers append file names to the result
    ''' and test the path with File.Exists.
    ''' </summary>
    Friend Function ET_GetInstallPath() As String
        Try
            Dim pRegKeyLM As Microsoft.Win32.RegistryKey
            Dim pRegKeyCU As Microsoft.Win32.RegistryKey
            Dim regPath As String
            Dim regKey As String
            Dim regValue As String
            regValue = ""

            regPath = "SOFTWARE\MiviLin\VelriVan"
            regKey = "InstallPath"

            pRegKeyLM = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
            ' These Using blocks dispose the base keys even though the variables are reassigned to
            ' subkeys below; each opened subkey gets its own Using block.
            Using pBaseLM As Microsoft.Win32.RegistryKey = pRegKeyLM
                pRegKeyCU = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.CurrentUser, Microsoft.Win32.RegistryView.Registry64)
                Using pBaseCU As Microsoft.Win32.RegistryKey = pRegKeyCU
                    'First try local machine. Fallback to current user, if no entries found
                    pRegKeyLM = pRegKeyLM.OpenSubKey(regPath)
                    If Not pRegKeyLM Is Nothing Then
                        Using pRegKeyLM
                            regValue = pRegKeyLM.GetValue(regKey).ToString
                        End Using
                    Else
                        pRegKeyCU = pRegKeyCU.OpenSubKey(regPath)
                        If Not pRegKeyCU Is Nothing Then
                            Using pRegKeyCU
                                regValue = pRegKeyCU.GetValue(regKey).ToString
                            End Using
                        End If
                    End If
                End Using
            End Using
            Return regValue
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Builds the on-disk path of a feature class from its workspace. A directory workspace gives
    ''' folder\name.shp, and any other workspace gives workspace path\name; for example, a class
    ''' parcels in D:\w\x.gdb gives D:\w\x.gdb\parcels. This is the form ET_DatasourceTypeDetail and
    ''' ET_FCFromString parse back, and any failure, such as a null class, returns an empty string.
    ''' </summary>
    Friend Function ET_GetDatasetPath(ByVal pFeatureClass As IFeatureClass) As String
        Try
            Dim pDataset As IDataset
            pDataset = pFeatureClass
            Dim pWorkspace As IWorkspace
            pWorkspace = pDataset.Workspace
            If pWorkspace.IsDirectory Then
                Return (pWorkspace.PathName & "\" & pDataset.BrowseName & ".shp").Replace("\"c, Path.DirectorySeparatorChar)
            Else
                Return (pWorkspace.PathName & "\" & pDataset.BrowseName).Replace("\"c, Path.DirectorySeparatorChar)
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Maps the workspace type to the label used in the layer records. File system maps to
    ''' Shapefile, local database to FileGDB, remote database to SDE, anything else to Undefined,
    ''' and any exception to an empty string. The ByRef argument is never reassigned.
    ''' </summary>
    Friend Function ET_GetFCDatasourceType(ByRef pFeatureClass As IFeatureClass) As String
        Try
            Dim pDataset As IDataset
            pDataset = pFeatureClass
            If pDataset.Workspace.Type = esriWorkspaceType.esriFileSystemWorkspace Then
                Return "Shapefile"
            ElseIf pDataset.Workspace.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                Return "FileGDB"
            ElseIf pDataset.Workspace.Type = esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                Return "SDE"
            Else
                Return "Undefined"
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Friend Function ET_GetAllFeatureLayers() As List(Of String)
        'Returns string list of all polygon, polyline, point, and multipoint feature layers. The string list item contains the layer name as delivered by the TOC,
        'the int value symbolizes the drawiing order (0=top), the datasource type (Shapefile, G-DB), the feature class geometry type (Polygon, Polyline, Point, Multipoint),
        'and the full path and FC name if Shapefile.
        'Layer name separator is '|', item separator is '*'. Issue on ET_GW Win end: parse coming List sequentially for strings.
        Dim pApp As IApplication = My.ArcMap.Application
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As UID = Nothing
        Dim retVal As Boolean
        Dim retList As New List(Of String)
        Dim geomType As String
        Dim lyrName As String
        Dim dataType As String
        Dim datasetPath As String
        Dim ind As Integer
        Try
            ' An empty map returns Nothing rather than an empty list, so callers must check for
            ' both.
            If pMap.LayerCount = 0 Then
                Return Nothing
            Else
                pUID = New UIDClass
                ' The UID restricts the enumeration to layers implementing that interface, and the
                ' True argument also walks layers nested inside group layers.
                pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
                pEnumLayer = pMap.Layers(pUID, True)
                pEnumLayer.Reset()
                pFeatureLayer = pEnumLayer.Next
                ' ind counts every enumerated layer, including invalid, annotation and skipped
                ' ones. It is therefore the layer's position in enumeration order, not its index
                ' in the returned list.
                ind = 0
                Do While Not pFeatureLayer Is Nothing
                    If pFeatureLayer.Valid Then
                        If TypeOf pFeatureLayer Is IFeatureLayer Then
                            Dim pfc As IFeatureClass = pFeatureLayer.FeatureClass
                            dataType = ET_GetFCDatasourceType(pfc)
                            datasetPath = ET_GetDatasetPath(pfc)
                            ' Every non-word character becomes an underscore, so the name cannot
                            ' carry the | or * separators; for example, Roads (main) becomes
                            ' Roads__main_.
                            lyrName = System.Text.RegularExpressions.Regex.Replace(pFeatureLayer.Name, "[^\w]", "_")
                            ' Annotation classes are dropped; of the rest, only polyline, polygon,
                            ' multipoint and point shapes are listed, and any other shape sets
                            ' retVal False.
                            If pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation Then
                                retVal = True
                                If pfc.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                    geomType = "Polyline"
                                ElseIf pfc.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                    geomType = "Polygon"
                                ElseIf pfc.ShapeType = esriGeometryType.esriGeometryMultipoint Then
                                    geomType = "Multipoint"
                                ElseIf pfc.ShapeType = esriGeometryType.esriGeometryPoint Then
                                    geomType = "Point"
                                Else
                                    retVal = False
                                    geomType = "Unknown"
                                End If
                                If retVal Then
                                    ' Example record:
                                    ' Roads__main_|2|Shapefile|Polyline|C:\data\roads.shp. If a
                                    ' helper failed, its field is an empty string, but the record
                                    ' is still added.
                                    retList.Add(lyrName & "|" & ind.ToString & "|" & dataType & "|" & geomType & "|" & datasetPath)
                                End If
                            End If
                        End If
                    End If
                    pFeatureLayer = pEnumLayer.Next
                    ind = ind + 1
                Loop
                Return retList
            End If

        Catch ex As Exception
            ' Any exception discards the partial list and returns Nothing.
            Return Nothing
        Finally
            ' The document and map wrappers are shared with the application, so they are not
            ' released here.
        End Try
    End Function

    ''' <summary>
    ''' Returns the unsanitized names of feature layers whose class matches a type code. Polygon,
    ''' Polyline, Point and Multipoint select one shape, PgPl and PgPlMp combine several, and all of
    ''' these skip annotation; All admits every shape except multipoint and AllMp admits every
    ''' layer, neither testing for annotation. An unrecognized code yields an empty list, and an
    ''' empty map yields Nothing.
    ''' </summary>
    Friend Function ET_GetFeatureLayers(ByRef pTyp As String) As List(Of String)
        Dim pApp As IApplication = My.ArcMap.Application
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap
        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim retList As New List(Of String)
        Dim pEnumLayer As IEnumLayer = Nothing
        Dim pUID As UID = Nothing
        Try
            If pMap.LayerCount = 0 Then
                Return Nothing
            Else
                pUID = New UIDClass
                pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
                pEnumLayer = pMap.Layers(pUID, True)
                pEnumLayer.Reset()
                pFeatureLayer = pEnumLayer.Next
                Do While Not pFeatureLayer Is Nothing
                    If pFeatureLayer.Valid Then
                        If TypeOf pFeatureLayer Is IFeatureLayer Then
                            Select Case pTyp
                                Case "Polygon"
                                    ' And is the non-short-circuit operator, so both FeatureClass
                                    ' properties are read for every layer the case examines.
                                    If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon And pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation Then
                                        retList.Add(pFeatureLayer.Name)
                                    End If
                                Case "Polyline"
                                    If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline And pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation Then
                                        retList.Add(pFeatureLayer.Name)
                                    End If
                                Case "PgPl"
                                    If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon) And pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation Then
                                        retList.Add(pFeatureLayer.Name)
                                    End If
                                Case "PgPlMp"
                                    If (pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPolygon Or pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint) And pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation Then
                                        retList.Add(pFeatureLayer.Name)
                                    End If
                                Case "Point"
                                    If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryPoint And pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation Then
                                        retList.Add(pFeatureLayer.Name)
                                    End If
                                Case "Multipoint"
                                    If pFeatureLayer.FeatureClass.ShapeType = esriGeometryType.esriGeometryMultipoint And pFeatureLayer.FeatureClass.FeatureType <> esriFeatureType.esriFTAnnotation Then
                                        retList.Add(pFeatureLayer.Name)
                                    End If
                                Case "All"
                                    If pFeatureLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryMultipoint Then
                                        retList.Add(pFeatureLayer.Name)
                                    End If
                                Case "AllMp"
                                    retList.Add(pFeatureLayer.Name)
                            End Select
                        End If
                    End If
                    pFeatureLayer = pEnumLayer.Next
                Loop
                Return retList
            End If

        Catch ex As Exception
            Return Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Opens a feature class from a full path. The path is classified by ET_DatasourceTypeDetail
    ''' and split at its last separator by ET_PathAndNameFromString; the workspace is then opened on
    ''' the path part and the class on the name part. For C:\data\roads.shp the shapefile factory
    ''' opens C:\data and asks for roads.shp; for D:\w\x.gdb\parcels the file geodatabase factory
    ''' opens D:\w\x.gdb and asks for parcels. Unknown types and every exception return Nothing.
    ''' </summary>
    Friend Function ET_FCFromString(ByVal sOutFName As String) As IFeatureClass
        Dim pFeatureClass As IFeatureClass
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim dbType As String
        Dim sPath As String = ""
        Dim sName As String = ""

        Try
            ' The program names a layer in a container x.gdb\fc on every system; split it at the separator here.
            sOutFName = sOutFName.Replace("\"c, Path.DirectorySeparatorChar)
            dbType = ET_DatasourceTypeDetail(sOutFName)
            If dbType = "Unknown" Then
                Return Nothing
            Else
                Dim sReturn As String
                sReturn = ET_PathAndNameFromString(sOutFName, sPath, sName)
                If dbType = "Shapefile" Then
                    ' The factory is created from its ProgID at run time, so that class must be
                    ' registered. If it is not, the exception returns Nothing.
                    pWorkspaceFactory = CreateObject("esriDataSourcesFile.ShapefileWorkspaceFactory")
                ElseIf dbType = "PGDB" Then
                    pWorkspaceFactory = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")

                ElseIf dbType = "FGDB" Then
                    pWorkspaceFactory = CreateObject("esriDataSourcesGDB.FileGDBWorkspaceFactory")

                Else
                    Return Nothing
                End If
                ' The second argument is the parent window handle for any prompt the factory
                ' shows; 0 gives none.
                pFeatureWorkspace = pWorkspaceFactory.OpenFromFile(sPath, 0)
                pFeatureClass = pFeatureWorkspace.OpenFeatureClass(sName)
                If pFeatureClass Is Nothing Then
                    MsgBox("Could not open " & sOutFName)
                    Return Nothing
                Else
                    Return pFeatureClass
                End If
            End If

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Splits at the last separator and classifies by extension, case-insensitively. A name ending
    ''' .shp or .dbf is tested first and gives Shapefile; otherwise a path ending .mdb gives PGDB
    ''' and one ending .gdb gives FGDB. For C:\data\roads.shp (17 characters) the separator is found
    ''' at position 8, giving path Mid(…, 1, 7) = C:\data and name Right(…, 9) = roads.shp. A string
    ''' without a separator, or an empty one, reaches Mid with start 0, which throws, so the catch
    ''' returns Unknown.
    ''' </summary>
    Friend Function ET_DatasourceTypeDetail(ByRef sFullName As String) As String
        ' Gets the type of data source (File geodatabase (FGDB), Personal geodatabase (PGDB), Enterprise geodatabase (SDE), Shapefile (SHP))
        ' returns the type as a string on success, an empty string on failure
        Dim sPath As String = String.Empty
        Dim sNam As String = String.Empty
        Try
            Dim nlen As Integer ' number of characters in the full name input string
            Dim nleftlen As Integer ' number of characters in the path
            Dim scompsym As String ' symbol to search for in the full name input string
            nlen = Len(sFullName)
            scompsym = Path.DirectorySeparatorChar
            For nleftlen = nlen To 0 Step -1
                ' Search, starting at the end, for the last occurence of the directory separator, then split into path and name
                If Mid(sFullName, nleftlen, 1) = scompsym Then
                    sPath = Mid(sFullName, 1, nleftlen - 1)
                    sNam = Right(sFullName, nlen - nleftlen)
                    Exit For
                End If
            Next
            'Now we have the path in sPath and the name in sNam
            'Determine data base type
            'Use sPath and name to distinguish ESRI formats: Shapefile (sNam ends with .shp or .dbf), PGDB (sPath ends with .mdb),
            ' FGDB (sPath ends with .gdb)
            If (UCase(Right(sNam, 4)) = ".SHP" Or UCase(Right(sNam, 4)) = ".DBF") Then
                Return "Shapefile"
            ElseIf UCase(Right(sPath, 4)) = ".MDB" Then
                Return "PGDB"
            ElseIf UCase(Right(sPath, 4)) = ".GDB" Then
                Return "FGDB"
            Else
                Return "Unknown"
            End If
        Catch
            Return "Unknown"
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Uses the same last-separator split as ET_DatasourceTypeDetail, but hands the parts back
    ''' through the ByRef arguments and also returns them joined as path|name. Without a separator,
    ''' Mid throws at position 0, the catch returns an empty string, and sPath and sNam keep their
    ''' incoming values.
    ''' </summary>
    Friend Function ET_PathAndNameFromString(ByVal sFullName As String, ByRef sPath As String, ByRef sNam As String) As String
        Try
            Dim nlen As Integer ' number of characters in the full name input string
            Dim nleftlen As Integer ' number of characters in the path
            Dim scompsym As String ' symbol to search for in the full name input string
            nlen = Len(sFullName)
            scompsym = Path.DirectorySeparatorChar
            Dim nlast As Long = 1
            For nleftlen = nlen To 0 Step -1
                ' Search, starting at the end, for the last occurence of the directory separator, then split into path and name
                If Mid(sFullName, nleftlen, 1) = scompsym Then
                    nlast = 2
                    sPath = Mid(sFullName, 1, nleftlen - 1)
                    nlast = 3
                    sNam = Right(sFullName, nlen - nleftlen)
                    nlast = 4
                    Exit For
                End If
            Next
            Return (sPath & "|" & sNam)
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Wraps the class in a new feature layer named after the class alias, adds it to the map and
    ''' redraws the active view. Any failure is swallowed, so the caller gets no signal when no
    ''' layer was added.
    ''' </summary>
    Friend Sub ET_AddLayerToMap(ByVal pFeatureClass As IFeatureClass, ByVal pMap As IMap)
        Try
            Dim activeView As IActiveView = pMap
            Dim pFeatureLayer As IFeatureLayer
            pFeatureLayer = New FeatureLayer
            pFeatureLayer.FeatureClass = pFeatureClass
            pFeatureLayer.Name = pFeatureLayer.FeatureClass.AliasName
            pMap.AddLayer(pFeatureLayer)
            activeView.Refresh()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Decrements the reference count of the runtime callable wrapper. A non-COM or null argument
    ''' makes ReleaseComObject throw, and that exception is ignored.
    ''' </summary>
    Friend Sub ET_ReleaseObject(ByRef o As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        Catch
        End Try
    End Sub

End Module
