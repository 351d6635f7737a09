Imports WelmeRio
Imports OSGeo

Namespace Global.App
    ''' <summary>
    ''' Checks and opens the layer paths the wizards hold: a file (roads.shp), or a container and a
    ''' layer in it joined by AppGlobals.LayerSign (city.gdb\Wells). OpenOGRVectPath gives the opened
    ''' data source and layer; the caller closes it.
    ''' </summary>
    Friend Class PathValidator
        Friend DataSource As OGR.DataSource
        Friend Layer As OGR.Layer

        Shared Sub New()
            OGR.Ogr.RegisterAll()
        End Sub

        ''' <summary>
        ''' True when OGR opens the path as a vector layer. The second argument is passed in many forms
        ''' by the wizards (an extension, a label, a flag) and does not change the check.
        ''' </summary>
        Friend Shared Function IsValidPath(ByVal path As String, Optional ByVal pathKind As Object = Nothing) As Boolean
            Dim handle As PathValidator = OpenOGRVectPath(path)
            If handle Is Nothing Then Return False
            handle.Close()
            Return True
        End Function

        Friend Shared Function OpenOGRVectPath(ByVal path As String, Optional ByVal update As Boolean = False) As PathValidator
            If path Is Nothing OrElse path.Trim().Length = 0 Then Return Nothing
            ' GDAL gets forward slashes only; the container/layer separator is a backslash.
            Dim source As String = path.Trim().Replace("\"c, "/"c)
            Dim layerName As String = Nothing
            If Not (IO.File.Exists(source) OrElse IO.Directory.Exists(source)) Then
                Dim cut As Integer = source.LastIndexOf("/"c)
                If cut <= 0 Then Return Nothing
                layerName = source.Substring(cut + 1)
                source = source.Substring(0, cut)
                If Not (IO.File.Exists(source) OrElse IO.Directory.Exists(source)) Then Return Nothing
            End If
            Try
                Dim ds As OGR.DataSource = OGR.Ogr.Open(source, If(update, 1, 0))
                If ds Is Nothing Then Return Nothing
                Dim lyr As OGR.Layer = Nothing
                If layerName IsNot Nothing Then
                    lyr = ds.GetLayerByName(layerName)
                ElseIf ds.GetLayerCount() > 0 Then
                    lyr = ds.GetLayerByIndex(0)
                End If
                If lyr Is Nothing Then
                    ds.Dispose()
                    Return Nothing
                End If
                Return New PathValidator With {.DataSource = ds, .Layer = lyr}
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Friend Sub Close()
            If DataSource IsNot Nothing Then DataSource.Dispose()
            DataSource = Nothing
            Layer = Nothing
        End Sub
    End Class
End Namespace
