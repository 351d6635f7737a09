Option Strict On

Imports OSGeo.OGR

' Workers of XmlCache that the entry points of AlneRix/CYVOVOOutRun.8.vb call.

Namespace DataAccess
Partial Module XmlCache

    ''' <summary>
    ''' Reads the KML/KMZ features (OGR's KML drivers: one layer per folder of placemarks) into datasets
    ''' in the workspace, one per layer under the layer's name (FormatConverter.WorkspaceOutputName), split
    ''' by geometry type when a folder mixes points, lines and polygons. Layers without features are
    ''' skipped and existing outputs are not overwritten. True when every layer with features was written.
    ''' </summary>
    Public Function ImportKml(ByVal sInFile As String, ByVal sOutWorkspaceName As String) As Boolean
        Dim ds As DataSource = Ogr.Open(sInFile.Replace("\"c, IO.Path.DirectorySeparatorChar), 0)
        If ds Is Nothing Then Return False
        Try
            Dim iWritten As Integer = 0
            For i As Integer = 0 To ds.GetLayerCount() - 1
                Dim pLayer As Layer = ds.GetLayerByIndex(i)
                If pLayer.GetFeatureCount(1) = 0 Then Continue For
                Dim sOut As String = FormatConverter.WorkspaceOutputName(sOutWorkspaceName, pLayer.GetName())
                If DatasetHandle.OutputExists(sOut) OrElse Not FormatConverter.WriteLayersByGeometryKind(New List(Of Layer) From {pLayer}, sOut, wkbGeometryType.wkbUnknown) Then
                    GeneralConstants.WriteToLogFile("Layer " & pLayer.GetName() & " not imported to " & sOut & NativeMethods.GetLastErrorMessage(), "ImportKml", False)
                    Return False
                End If
                iWritten += 1
            Next
            Return iWritten > 0
        Finally
            ds.Dispose()
        End Try
    End Function

End Module
End Namespace
