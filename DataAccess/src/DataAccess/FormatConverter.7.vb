Option Strict On

Imports OSGeo.OGR

' Workers of FormatConverter that the entry points of AlneRix/CYVOVOOutRun.7.vb call.

Namespace DataAccess
Partial Module FormatConverter

    ''' <summary>
    ''' Writes the listed datasets as layers of one GeoPackage, each named after its input's layer
    ''' (a.shp becomes the layer a); the GeoPackage is created when missing. A dataset that cannot
    ''' be opened or whose layer the GeoPackage holds already is skipped and makes the result False;
    ''' the others are still written.
    ''' </summary>
    Public Function ExportToGeoPackage(ByVal pDatasetNames As List(Of String), ByVal sOutFileName As String) As Boolean
        Dim bAllDone As Boolean = True
        For Each sName As String In pDatasetNames
            Dim pIn As DatasetHandle = DatasetHandle.OpenDataset(sName, "")
            If pIn Is Nothing Then
                GeneralConstants.WriteToLogFile("Cannot open " & sName & NativeMethods.GetLastErrorMessage(), "ExportToGeoPackage", False)
                bAllDone = False
                Continue For
            End If
            Try
                Dim sOut As String = IO.Path.Combine(sOutFileName.Trim(), pIn.ActiveLayer.GetName())
                bAllDone = WriteLayerCopy(pIn.ActiveLayer, sOut, "ExportToGeoPackage") AndAlso bAllDone
            Finally
                pIn.Dataset.Dispose()
            End Try
        Next
        Return bAllDone
    End Function

    ''' <summary>
    ''' Opens a GeoPackage (or other OGR source) for reading; Nothing when it does not open.
    ''' </summary>
    Public Function OpenDataSource(ByVal sInFileName As String) As OSGeo.OGR.DataSource
        If String.IsNullOrWhiteSpace(sInFileName) Then Return Nothing
        Return Ogr.Open(sInFileName.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar), 0)
    End Function

    ''' <summary>
    ''' Copies the listed layers (all when pLayerList is Nothing) into the workspace: a shapefile
    ''' each in a folder, or a layer each of a .gdb/.gpkg/.sqlite workspace. A layer the source
    ''' lacks or whose output exists already is skipped and makes the result False; the others
    ''' are still written. The data source stays open for its caller.
    ''' </summary>
    Public Function ImportLayers(ByVal pinDataSource As OSGeo.OGR.DataSource, ByVal sOutWorkspaceName As String,
                                 ByVal pLayerList As List(Of String)) As Boolean
        If pLayerList Is Nothing Then
            pLayerList = New List(Of String)
            For i As Integer = 0 To pinDataSource.GetLayerCount() - 1
                pLayerList.Add(pinDataSource.GetLayerByIndex(i).GetName())
            Next
        End If
        Dim bAllDone As Boolean = True
        For Each sName As String In pLayerList
            Dim oLayer As Layer = pinDataSource.GetLayerByName(sName)
            If oLayer Is Nothing Then
                GeneralConstants.WriteToLogFile("No layer " & sName & " in " & pinDataSource.GetName(), "ImportLayers", False)
                bAllDone = False
                Continue For
            End If
            Dim sOut As String = DuplicateRemovalTool.WorkspaceLayerName(sOutWorkspaceName, sName)
            bAllDone = WriteLayerCopy(oLayer, sOut, "ImportLayers") AndAlso bAllDone
        Next
        Return bAllDone
    End Function

    ''' <summary>
    ''' Writes a copy of oLayer (spatial reference, fields, features) as the new output sOut (see
    ''' DatasetHandle.CreateOutput). False, logged under sSource, when sOut exists already (it is
    ''' never overwritten) or cannot be written.
    ''' </summary>
    Friend Function WriteLayerCopy(ByVal oLayer As Layer, ByVal sOut As String, ByVal sSource As String) As Boolean
        If DatasetHandle.OutputExists(sOut) Then
            GeneralConstants.WriteToLogFile("The output " & sOut & " exists already.", sSource, False)
            Return False
        End If
        Dim h As DatasetHandle = DatasetHandle.CreateOutput(sOut, oLayer.GetGeomType(), oLayer.GetSpatialRef())
        If h Is Nothing Then
            GeneralConstants.WriteToLogFile("Cannot create " & sOut & NativeMethods.GetLastErrorMessage(), sSource, False)
            Return False
        End If
        Try
            CopyLayerInto(oLayer, h.ActiveLayer)
            Return True
        Catch ex As Exception
            GeneralConstants.WriteToLogFile(sOut & ": " & ex.Message, sSource, False)
            Return False
        Finally
            h.ActiveLayer.Dispose()
            h.Dataset.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Gives the new, empty layer oDst the fields of oSrc and then its features.
    ''' </summary>
    Friend Sub CopyLayerInto(ByVal oSrc As Layer, ByVal oDst As Layer)
        Dim oDefn As FeatureDefn = oSrc.GetLayerDefn()
        For i As Integer = 0 To oDefn.GetFieldCount() - 1
            oDst.CreateField(oDefn.GetFieldDefn(i), 1)
        Next
        AppendFeatures(oSrc, oDst)
    End Sub

    ''' <summary>
    ''' Appends every feature of oSrc to oDst in one transaction, attributes by field name (see
    ''' DatasetHandle.CopyAttributes); into a layer of a multi-part type, single geometries go as
    ''' one-part multi geometries.
    ''' </summary>
    Friend Sub AppendFeatures(ByVal oSrc As Layer, ByVal oDst As Layer)
        Dim eType As wkbGeometryType = oDst.GetGeomType()
        Dim bMulti As Boolean = Ogr.GT_IsSubClassOf(Ogr.GT_Flatten(eType), wkbGeometryType.wkbGeometryCollection) <> 0
        Dim oDefn As FeatureDefn = oDst.GetLayerDefn()
        oDst.StartTransaction()
        oSrc.ResetReading()
        Dim f As Feature = oSrc.GetNextFeature()
        While f IsNot Nothing
            Using fOut As New Feature(oDefn)
                Dim g As Geometry = f.GetGeometryRef()
                If g IsNot Nothing Then fOut.SetGeometry(If(bMulti, Ogr.ForceTo(g, eType), g))
                DatasetHandle.CopyAttributes(f, fOut)
                oDst.CreateFeature(fOut)
            End Using
            f.Dispose()
            f = oSrc.GetNextFeature()
        End While
        oDst.CommitTransaction()
    End Sub

End Module
End Namespace
